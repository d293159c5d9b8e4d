' Stand-in for the watershed model program (swat2012.exe), started in a TxtInOut folder: it reads
' file.cio and the files it names (fig file, .sub, .hru, .mgt, precipitation gauges) and writes
' output.std, output.rch, output.sub and output.hru with a plain water balance of those inputs:
' per HRU and period, precipitation from the first gauge, surface runoff = precipitation * CN2/200,
' percolation = 20 % of precipitation, evapotranspiration = the rest; a subbasin sums its HRUs
' (area-weighted), its reach carries the subbasin's runoff volume (no routing). Exit code 0, or 1 with
' a message when an input file is missing.
' file.cio's ICLB picks the analysis modes, each a set of such runs on changed parameters (changepar.dat:
' lower, upper bound, method 1 replace / 2 add / 3 multiply, name; applied wherever an input file
' gives "value | NAME"), judged by the mean flow of the reach of sensin.dat's or parasolin.dat's
' SUBBASIN and, where an observed file (one value per output period, the line's last number) is named
' (OBSFILE), by the sum of squared errors: 1 sensitivity (Latin hypercube points, each moved one
' parameter at a time by 5 % of its range; the mean relative change per 5 % ranks the parameters),
' 2 calibration (MAXN Latin hypercube samples; best = least squared error, good = within 10 % of it),
' 4/5/6 rerun with bestpar.out's set / each of goodpar.out's sets.

Module Program

    Private Class Hru
        Public Name, Lulc As String
        Public Fraction, Cn2 As Double
    End Class

    Private Class Subbasin
        Public Number As Integer
        Public Area As Double
        Public Hrus As New List(Of Hru)
    End Class

    Function Main() As Integer
        Try
            Dim iclb As Integer = CInt(Value(ReadInput("file.cio"), "ICLB"))
            If iclb = 1 OrElse iclb = 2 Then
                Analyse(iclb)
            ElseIf iclb >= 4 Then
                For Each sLine As String In File.ReadAllLines(If(iclb = 4, "bestpar.out", "goodpar.out")).Skip(1)
                    Dim v As Double() = sLine.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(x) Val(x)).ToArray()
                    For i As Integer = 0 To m_Pars.Count - 1
                        m_Pars(i).Value = v(i)
                    Next
                    Run()
                Next
            Else
                Run()
            End If
            Return 0
        Catch ex As FileNotFoundException
            Console.WriteLine("ERROR: " & ex.Message)
            File.WriteAllText("output.std", "  SWAT run stopped: " & ex.Message & vbCrLf)
            Return 1
        End Try
    End Function

    ''' <summary>The file's text; a missing file stops the run with its name.</summary>
    Private Function ReadInput(ByVal sName As String) As String
        If Not File.Exists(sName) Then Throw New FileNotFoundException("input file " & sName & " not found", sName)
        Return File.ReadAllText(sName)
    End Function

    ''' <summary>The value before "| NAME" in a model input text (0 when the line is missing).</summary>
    Private Function Value(ByVal sText As String, ByVal sName As String) As Double
        Dim m As Match = Regex.Match(sText, "^\s*(\S+)\s*\|\s*" & sName & "\b", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
        If Not m.Success Then Return 0
        Dim v As Double = Val(m.Groups(1).Value)
        For Each p As Par In m_Pars.Where(Function(x) x.Name.Equals(sName, StringComparison.OrdinalIgnoreCase))
            v = If(p.Imet = 1, p.Value, If(p.Imet = 2, v + p.Value, v * p.Value))
        Next
        Return v
    End Function

    Private Class Par
        Public Name As String
        Public Imet As Integer
        Public Lower, Upper, Value As Double
    End Class

    ' The changed parameters of the analysis (changepar.dat) and their values in the current run
    Private ReadOnly m_Pars As List(Of Par) = ReadPars()

    Private Function ReadPars() As List(Of Par)
        Dim pars As New List(Of Par)
        If File.Exists("changepar.dat") Then
            For Each sLine As String In File.ReadAllLines("changepar.dat")
                Dim f As String() = sLine.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                If f.Length >= 4 Then pars.Add(New Par With {.Lower = Val(f(0)), .Upper = Val(f(1)), .Imet = CInt(Val(f(2))), .Name = f(3)})
            Next
        End If
        Return pars
    End Function

    ''' <summary>Sensitivity (iclb 1) or calibration (iclb 2): the runs on the parameter ranges and
    ''' their report files.</summary>
    Private Sub Analyse(ByVal iclb As Integer)
        Dim sIn As String = ReadInput(If(iclb = 1, "sensin.dat", "parasolin.dat"))
        Dim iSub As Integer = CInt(Value(sIn, "SUBBASIN")), n As Integer = Math.Max(1, CInt(Value(sIn, If(iclb = 1, "NINTVAL", "MAXN"))))
        Dim sObs As Match = Regex.Match(sIn, "^\s*(\S+)\s*\|\s*OBSFILE", RegexOptions.Multiline)
        Dim obs As New List(Of Double)
        If sObs.Success Then
            For Each sLine As String In ReadInput(sObs.Groups(1).Value).Split(New Char() {ControlChars.Lf})
                Dim f As String() = sLine.Split(New Char() {" "c, ControlChars.Tab, ","c, ControlChars.Cr}, StringSplitOptions.RemoveEmptyEntries)
                If f.Length > 0 AndAlso IsNumeric(f.Last()) Then obs.Add(Val(f.Last()))
            Next
        End If
        Dim nPar As Integer = m_Pars.Count, rnd As New Random(n * 31 + nPar)
        Dim sNames As String = String.Concat(m_Pars.Select(Function(p) p.Name.PadLeft(12)))
        ' Latin hypercube: per parameter a shuffled interval per sample, a random point in it
        Dim lh(n - 1, nPar - 1) As Double
        For k As Integer = 0 To nPar - 1
            Dim perm As Integer() = Enumerable.Range(0, n).OrderBy(Function(x) rnd.Next()).ToArray()
            For j As Integer = 0 To n - 1
                lh(j, k) = (perm(j) + rnd.NextDouble()) / n
            Next
        Next
        ' one run per point: its normalized point, values, mean flow and squared error
        Dim pts As New List(Of Double()), vals As New List(Of Double()), resp As New List(Of Double), ssq As New List(Of Double)
        Dim runAt As Action(Of Double()) = Sub(u)
                                               For k As Integer = 0 To nPar - 1
                                                   m_Pars(k).Value = m_Pars(k).Lower + u(k) * (m_Pars(k).Upper - m_Pars(k).Lower)
                                               Next
                                               Dim q As List(Of Double) = Run()(iSub)
                                               pts.Add(u) : vals.Add(m_Pars.Select(Function(p) p.Value).ToArray())
                                               resp.Add(q.Average())
                                               ssq.Add(Enumerable.Range(0, Math.Min(q.Count, obs.Count)).Sum(Function(t) (q(t) - obs(t)) ^ 2))
                                           End Sub
        Dim rows As Func(Of IEnumerable(Of Double()), String) = Function(r) String.Join(vbCrLf, r.Select(Function(x) String.Concat(x.Select(Function(v) v.ToString("0.000000E+00").PadLeft(14))))) & vbCrLf
        Dim lhRows As New List(Of Double())
        For j As Integer = 0 To n - 1
            Dim u(nPar - 1) As Double
            For k As Integer = 0 To nPar - 1
                u(k) = lh(j, k)
            Next
            lhRows.Add(u)
            runAt(u)
            If iclb = 1 Then
                For k As Integer = 0 To nPar - 1
                    Dim u2 As Double() = CType(u.Clone(), Double())
                    u2(k) += If(u2(k) + 0.05 > 1, -0.05, 0.05)
                    runAt(u2)
                Next
            End If
        Next
        Dim sTitle As String = "SWAT stand-in " & If(iclb = 1, "sensitivity", "calibration") & ", " & resp.Count & " runs, subbasin " & iSub & vbCrLf
        If iclb = 1 Then
            ' partial sensitivity of parameter k at point j: relative change of the mean flow per 5 %
            Dim sens(nPar - 1) As List(Of Double)
            For k As Integer = 0 To nPar - 1
                sens(k) = New List(Of Double)
                For j As Integer = 0 To n - 1
                    Dim m0 As Double = resp(j * (nPar + 1)), m1 As Double = resp(j * (nPar + 1) + k + 1)
                    sens(k).Add(If(m0 + m1 = 0, 0, Math.Abs((m1 - m0) / ((m1 + m0) / 2)) / 0.05))
                Next
            Next
            Dim order As Integer() = Enumerable.Range(0, nPar).OrderByDescending(Function(k) sens(k).Average()).ToArray()
            File.WriteAllText("lathyppar.out", sTitle & rows(lhRows))
            File.WriteAllText("oatpar.out", sTitle & rows(pts))
            File.WriteAllText("senspar.out", sTitle & sNames & vbCrLf & rows(vals))
            File.WriteAllText("sensrespons.out", sTitle & rows(resp.Select(Function(v) {v})))
            If obs.Count > 0 Then File.WriteAllText("sensobjf.out", sTitle & rows(ssq.Select(Function(v) {v})))
            File.WriteAllText("sensout.out", sTitle & String.Concat(Enumerable.Range(0, nPar).Select(Function(k) String.Format("{0,-12}  mean {1,12:F6}  variance {2,12:F6}  partial:{3}", m_Pars(k).Name, sens(k).Average(), sens(k).Average(Function(v) (v - sens(k).Average()) ^ 2), rows({sens(k).ToArray()})))))
            File.WriteAllText("sensresult.out", sTitle & String.Concat(order.Select(Function(k, r) String.Format("{0,4}  {1,-12}{2,12:F6}{3}", r + 1, m_Pars(k).Name, sens(k).Average(), vbCrLf))))
        Else
            ' best: the least squared error; good: within 10 % of it
            Dim best As Integer = ssq.IndexOf(ssq.Min())
            Dim good As Integer() = Enumerable.Range(0, ssq.Count).Where(Function(i) ssq(i) <= ssq(best) * 1.1).ToArray()
            File.WriteAllText("sceobjf.out", sTitle & rows(ssq.Select(Function(v) {v})))
            File.WriteAllText("scerespons.out", sTitle & rows(resp.Select(Function(v) {v})))
            File.WriteAllText("scepar.out", sNames & vbCrLf & rows(vals))
            File.WriteAllText("sceparobj.out", sNames & "         SSQ" & vbCrLf & rows(vals.Select(Function(v, i) v.Concat({ssq(i)}).ToArray())))
            File.WriteAllText("goodpar.out", sNames & vbCrLf & rows(good.Select(Function(i) vals(i))))
            File.WriteAllText("uncobjf.good", sTitle & rows(good.Select(Function(i) {ssq(i)})))
            File.WriteAllText("bestpar.out", sNames & vbCrLf & rows({vals(best)}))
            File.WriteAllText("senspar.out", String.Concat(m_Pars.Select(Function(p) String.Format("{0,-12}{1,4}{2,14:F6}{3,14:F6}{4}", p.Name, p.Imet, p.Lower, p.Upper, vbCrLf))))
            File.WriteAllText("parasolout.out", sTitle & String.Format("  least SSQ {0:F6} (run {1}), {2} good parameter sets (SSQ <= {3:F6}){4}", ssq(best), best + 1, good.Length, ssq(best) * 1.1, vbCrLf) &
                String.Concat(Enumerable.Range(0, nPar).Select(Function(k) String.Format("{0,-12} best {1,12:F6}  good {2,12:F6} - {3,12:F6}{4}", m_Pars(k).Name, vals(best)(k), good.Min(Function(i) vals(i)(k)), good.Max(Function(i) vals(i)(k)), vbCrLf))))
        End If
    End Sub

    ''' <summary>One run: its output files; gives each subbasin's reach flow per period.</summary>
    Private Function Run() As Dictionary(Of Integer, List(Of Double))
        Dim flows As New Dictionary(Of Integer, List(Of Double))
        Dim sCio As String = ReadInput("file.cio")
        Dim nbyr As Integer = CInt(Value(sCio, "NBYR")), iyr As Integer = CInt(Value(sCio, "IYR"))
        Dim idaf As Integer = CInt(Value(sCio, "IDAF")), idal As Integer = CInt(Value(sCio, "IDAL"))
        Dim iprint As Integer = CInt(Value(sCio, "IPRINT")), nyskip As Integer = CInt(Value(sCio, "NYSKIP"))
        Dim sFig As Match = Regex.Match(sCio, "\S+\.fig\b", RegexOptions.IgnoreCase)
        Dim sFigText As String = ReadInput(If(sFig.Success, sFig.Value, "fig.fig"))

        ' the subbasins the fig file names, their areas and HRUs
        Dim subs As New List(Of Subbasin)
        For Each m As Match In Regex.Matches(sFigText, "\b\d+\.sub\b", RegexOptions.IgnoreCase)
            Dim sSub As String = ReadInput(m.Value)
            Dim s As New Subbasin With {.Number = subs.Count + 1, .Area = Value(sSub, "SUB_KM")}
            For Each h As Match In Regex.Matches(sSub, "\b(\d+)\.hru", RegexOptions.IgnoreCase)
                Dim sHru As String = ReadInput(h.Value)
                Dim sMgt As String = ReadInput(h.Groups(1).Value & ".mgt")
                Dim lu As Match = Regex.Match(sHru, "(?:Luse|LANDUSE):\s*(\w+)", RegexOptions.IgnoreCase)
                s.Hrus.Add(New Hru With {.Name = h.Groups(1).Value, .Lulc = If(lu.Success, lu.Groups(1).Value, "HRU"), .Fraction = Value(sHru, "HRU_FR"), .Cn2 = Value(sMgt, "CN2")})
            Next
            subs.Add(s)
        Next

        ' daily precipitation of the first gauge file that file.cio names
        Dim rain As New Dictionary(Of Date, Double)
        Dim sPcp As Match = Regex.Match(sCio, "\S+\.pcp\b", RegexOptions.IgnoreCase)
        If sPcp.Success Then
            For Each sLine As String In ReadInput(sPcp.Value).Split(New Char() {ControlChars.Lf})
                If sLine.Length >= 12 AndAlso IsNumeric(sLine.Substring(0, 7)) Then
                    rain(New Date(CInt(sLine.Substring(0, 4)), 1, 1).AddDays(CInt(sLine.Substring(4, 3)) - 1)) = Val(sLine.Substring(7, 5))
                End If
            Next
        End If

        ' the periods: days, months or years from the first printed day
        Dim dStart As Date = New Date(iyr + nyskip, 1, 1).AddDays(If(nyskip = 0, idaf - 1, 0))
        Dim dEnd As Date = New Date(iyr + nbyr - 1, 1, 1).AddDays(idal - 1)
        Dim periods As New List(Of KeyValuePair(Of Integer, List(Of Date)))
        Dim d As Date = dStart
        While d <= dEnd
            Dim key As Integer = If(iprint = 1, d.DayOfYear, If(iprint = 2, d.Year, d.Month))
            If periods.Count = 0 OrElse periods(periods.Count - 1).Key <> key Then periods.Add(New KeyValuePair(Of Integer, List(Of Date))(key, New List(Of Date)))
            periods(periods.Count - 1).Value.Add(d)
            d = d.AddDays(1)
        End While

        Dim rch As New List(Of String), subOut As New List(Of String), hruOut As New List(Of String)
        Dim total As Double, totalQ As Double, totalArea As Double
        For Each s As Subbasin In subs
            totalArea += s.Area
        Next
        For Each p As KeyValuePair(Of Integer, List(Of Date)) In periods
            Dim precip As Double = 0
            For Each day As Date In p.Value
                If rain.ContainsKey(day) Then precip += rain(day)
            Next
            For Each s As Subbasin In subs
                Dim subQ As Double = 0
                For Each h As Hru In s.Hrus
                    Dim q As Double = precip * h.Cn2 / 200, perc As Double = precip * 0.2
                    subQ += q * h.Fraction
                    hruOut.Add(String.Format("{0,-4}{1,5}{2,10}{3,5}{4,5}{5,5}{6,11:0.0000E+00}{7,10:F3}{8,10:F3}{9,10:F3}{10,10:F3}", h.Lulc, s.Hrus.IndexOf(h) + 1, h.Name, s.Number, 0, p.Key, s.Area * h.Fraction, precip, precip - q - perc, perc, q))
                Next
                subOut.Add(String.Format("BIGSUB{0,4}{1,9}{2,5}{3,11:0.0000E+00}{4,10:F3}{5,10:F3}{6,10:F3}", s.Number, 0, p.Key, s.Area, precip, precip - subQ - precip * 0.2, subQ))
                ' runoff volume (mm over km2) over the period's seconds gives m3/s
                Dim flow As Double = subQ * s.Area * 1000 / (p.Value.Count * 86400.0)
                If Not flows.ContainsKey(s.Number) Then flows(s.Number) = New List(Of Double)
                flows(s.Number).Add(flow)
                rch.Add(String.Format("REACH {0,4}{1,9}{2,6}{3,12:0.0000E+00}{4,12:0.0000E+00}{5,12:0.0000E+00}", s.Number, 0, p.Key, s.Area, 0.0, flow))
                totalQ += subQ * s.Area
            Next
            total += precip
        Next

        Dim sTitle As String = "SWAT stand-in " & Date.Now.ToString("M/d/yyyy") & vbCrLf
        File.WriteAllText("output.rch", sTitle & vbCrLf & " RCH      GIS   MON     AREAkm2  FLOW_INcms FLOW_OUTcms" & vbCrLf & String.Join(vbCrLf, rch) & vbCrLf)
        File.WriteAllText("output.sub", sTitle & vbCrLf & "  SUB      GIS  MON   AREAkm2  PRECIPmm      ETmm   SURQmm" & vbCrLf & String.Join(vbCrLf, subOut) & vbCrLf)
        File.WriteAllText("output.hru", sTitle & vbCrLf & "LULC  HRU       GIS  SUB  MGT  MON   AREAkm2  PRECIPmm      ETmm    PERCmm  SURQ_GENmm" & vbCrLf & String.Join(vbCrLf, hruOut) & vbCrLf)
        File.WriteAllText("output.std", sTitle & String.Format("  Simulation {0:d} to {1:d}, {2} subbasins, {3} HRUs{4}", dStart, dEnd, subs.Count, hruOut.Count \ Math.Max(periods.Count, 1), vbCrLf) &
            String.Format("  PRECIP = {0,10:F3} MM{1}  SURFACE RUNOFF Q = {2,10:F3} MM{1}", total, vbCrLf, If(totalArea > 0, totalQ / totalArea, 0)))
        Console.WriteLine("Execution successfully completed")
        Return flows
    End Function

End Module
