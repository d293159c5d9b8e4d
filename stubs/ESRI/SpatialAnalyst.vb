' Stand-in for ArcObjects (ESRI.ArcGIS.SpatialAnalyst): the hydrology, math, logical, conditional,
' extraction and zonal operators. Every operator is also its raster analysis environment; the cell
' work is in RasterCompute.vb.

Imports System.Linq
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.GeoAnalyst
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.SpatialAnalyst

    Public Interface IZonalOp
        Function ZonalStatistics(ByVal zoneData As Object, ByVal valueRaster As Object, ByVal statisticsType As esriGeoAnalysisStatisticsEnum, Optional ByVal ignoreNoData As Boolean = True) As IGeoDataset
        Function ZonalStatisticsAsTable(ByVal zoneData As Object, ByVal valueRaster As Object, Optional ByVal ignoreNoData As Boolean = True) As ITable
    End Interface

    Public Interface IConditionalOp
        Function Con(ByVal conditionalRaster As Object, ByVal trueRaster As Object, Optional ByVal falseRaster As Object = Nothing) As IGeoDataset
    End Interface

    Public Interface IExtractionOp
        Function Attribute(ByVal rasterDescriptor As Object) As IGeoDataset
        Function Points(ByVal geoDataset As Object, ByVal pointData As Object, Optional ByVal inside As Boolean = True) As IGeoDataset
        Function Polygon(ByVal geoDataset As Object, ByVal polygonData As Object, Optional ByVal inside As Boolean = True) As IGeoDataset
        Function Raster(ByVal geoDataset As Object, ByVal maskDataset As Object) As IGeoDataset
    End Interface

    Public Interface IHydrologyOp
        Function Fill(ByVal surfaceRaster As Object, Optional ByVal zLimit As Object = Nothing) As IGeoDataset
        Function FlowAccumulation(ByVal directionRaster As Object, Optional ByVal weightRaster As Object = Nothing) As IGeoDataset
        Function FlowDirection(ByVal surfaceRaster As Object, ByVal createDrop As Boolean, ByVal forceFlowAtEdge As Boolean) As IGeoDataset
        Function FlowLength(ByVal directionRaster As Object, ByVal upstream As Boolean, Optional ByVal weightRaster As Object = Nothing) As IGeoDataset
        Function SnapPourPoint(ByVal sourceData As Object, ByVal accumulationRaster As Object, ByVal snapDistance As Double) As IGeoDataset
        Function Watershed(ByVal directionRaster As Object, ByVal sourceData As Object) As IGeoDataset
    End Interface

    Public Interface ILogicalOp
        Function IsNull(ByVal geoDataset As Object) As IGeoDataset
    End Interface

    Public Interface IMathOp
        Function Divide(ByVal geoDataset1 As Object, ByVal geoDataset2 As Object) As IGeoDataset
        Function Float(ByVal geoDataset As Object) As IGeoDataset
        Function Int(ByVal geoDataset As Object) As IGeoDataset
        Function Negate(ByVal geoDataset As Object) As IGeoDataset
    End Interface

    ''' <summary>Con: the true raster's value where the condition is non-zero, else the false raster's (NoData without one).</summary>
    Public Class RasterConditionalOp
        Inherits RasterAnalysis
        Implements IConditionalOp

        Public Function Con(ByVal conditionalRaster As Object, ByVal trueRaster As Object, Optional ByVal falseRaster As Object = Nothing) As IGeoDataset Implements IConditionalOp.Con
            If falseRaster Is Nothing Then
                Return CellWise(New Object() {conditionalRaster, trueRaster}, AllInteger(trueRaster), _
                                Function(v) If(Double.IsNaN(v(0)) OrElse v(0) = 0, Double.NaN, v(1)))
            End If
            Return CellWise(New Object() {conditionalRaster, trueRaster, falseRaster}, AllInteger(trueRaster, falseRaster), _
                            Function(v) If(Double.IsNaN(v(0)), Double.NaN, If(v(0) <> 0, v(1), v(2))))
        End Function
    End Class

    ''' <summary>Extraction of cells: by a mask, by attribute, by points or by a polygon.</summary>
    Public Class RasterExtractionOp
        Inherits RasterAnalysis
        Implements IExtractionOp

        ''' <summary>The cells of a raster descriptor's selection.</summary>
        Public Function Attribute(ByVal rasterDescriptor As Object) As IGeoDataset Implements IExtractionOp.Attribute
            Return CellWise(New Object() {rasterDescriptor}, RasterGridOf(rasterDescriptor).IsInteger, Function(v) v(0))
        End Function

        ''' <summary>The cells holding the points (a point collection or a geometry); inside False keeps the other cells.</summary>
        Public Function Points(ByVal geoDataset As Object, ByVal pointData As Object, Optional ByVal inside As Boolean = True) As IGeoDataset Implements IExtractionOp.Points
            Dim frame As GridData = MakeFrame(geoDataset)
            Dim g As GridData = InputOn(geoDataset, frame)
            Dim hit As New HashSet(Of Integer)
            For Each p As NetTopologySuite.Geometries.Coordinate In GeometryConvert.ToNts(CType(pointData, IGeometry)).Coordinates
                If frame.Inside(frame.RowOf(p.Y), frame.ColOf(p.X)) Then hit.Add(frame.RowOf(p.Y) * frame.NCols + frame.ColOf(p.X))
            Next
            Dim out As GridData = g.Clone()
            For r As Integer = 0 To g.NRows - 1
                For c As Integer = 0 To g.NCols - 1
                    If hit.Contains(r * g.NCols + c) <> inside Then out.Values(r, c) = Double.NaN
                Next
            Next
            Return Result(out)
        End Function

        ''' <summary>The cells whose centre lies inside the polygon (outside it when inside is False).</summary>
        Public Function Polygon(ByVal geoDataset As Object, ByVal polygonData As Object, Optional ByVal inside As Boolean = True) As IGeoDataset Implements IExtractionOp.Polygon
            Dim frame As GridData = MakeFrame(geoDataset)
            Dim g As GridData = InputOn(geoDataset, frame)
            Dim loc As New NetTopologySuite.Algorithm.Locate.IndexedPointInAreaLocator(GeometryConvert.ToNts(CType(polygonData, IGeometry)))
            Dim out As GridData = g.Clone()
            For r As Integer = 0 To g.NRows - 1
                For c As Integer = 0 To g.NCols - 1
                    Dim bIn As Boolean = loc.Locate(New NetTopologySuite.Geometries.Coordinate(g.XOf(c), g.YOf(r))) <> NetTopologySuite.Geometries.Location.Exterior
                    If bIn <> inside Then out.Values(r, c) = Double.NaN
                Next
            Next
            Return Result(out)
        End Function

        ''' <summary>The cells of geoDataset where the mask (a raster, raster descriptor or feature class) has data.</summary>
        Public Function Raster(ByVal geoDataset As Object, ByVal maskDataset As Object) As IGeoDataset Implements IExtractionOp.Raster
            Return CellWise(New Object() {geoDataset, maskDataset}, RasterGridOf(geoDataset).IsInteger, _
                            Function(v) If(Double.IsNaN(v(1)), Double.NaN, v(0)))
        End Function
    End Class

    ''' <summary>Hydrology: fill, D8 flow direction, flow accumulation, flow length, snap pour point and watershed (RasterCompute).</summary>
    Public Class RasterHydrologyOp
        Inherits RasterAnalysis
        Implements IHydrologyOp

        Private Function OnFrame(ByVal o As Object) As GridData
            Return InputOn(o, MakeFrame(o))
        End Function

        Public Function Fill(ByVal surfaceRaster As Object, Optional ByVal zLimit As Object = Nothing) As IGeoDataset Implements IHydrologyOp.Fill
            ' zLimit is never read in this stub, so every sink is filled whatever its depth. In
            ' ArcObjects a zLimit caps the depth of the sinks that Fill fills and leaves deeper
            ' ones as they are.
            Return Result(RasterCompute.Fill(OnFrame(surfaceRaster)))
        End Function

        Public Function FlowAccumulation(ByVal directionRaster As Object, Optional ByVal weightRaster As Object = Nothing) As IGeoDataset Implements IHydrologyOp.FlowAccumulation
            ' weightRaster is ignored here, so each upstream cell counts as 1. When a weight
            ' raster is given, ArcObjects adds that raster's value for each upstream cell instead.
            Return Result(RasterCompute.FlowAccumulation(OnFrame(directionRaster)))
        End Function

        Public Function FlowDirection(ByVal surfaceRaster As Object, ByVal createDrop As Boolean, ByVal forceFlowAtEdge As Boolean) As IGeoDataset Implements IHydrologyOp.FlowDirection
            ' createDrop is never passed on, so the result is always the direction raster.
            ' ArcObjects gives the drop raster (the elevation drop per distance along each cell's
            ' flow) when createDrop is True.
            Return Result(RasterCompute.FlowDirection(OnFrame(surfaceRaster), forceFlowAtEdge))
        End Function

        Public Function FlowLength(ByVal directionRaster As Object, ByVal upstream As Boolean, Optional ByVal weightRaster As Object = Nothing) As IGeoDataset Implements IHydrologyOp.FlowLength
            ' weightRaster is ignored here, so lengths are plain distances along the flow. When a
            ' weight raster is given, ArcObjects multiplies each step by that raster's value.
            Return Result(RasterCompute.FlowLength(OnFrame(directionRaster), upstream))
        End Function

        Public Function SnapPourPoint(ByVal sourceData As Object, ByVal accumulationRaster As Object, ByVal snapDistance As Double) As IGeoDataset Implements IHydrologyOp.SnapPourPoint
            Dim acc As GridData = OnFrame(accumulationRaster)
            Return Result(RasterCompute.SnapPourPoint(InputOn(sourceData, acc), acc, snapDistance))
        End Function

        Public Function Watershed(ByVal directionRaster As Object, ByVal sourceData As Object) As IGeoDataset Implements IHydrologyOp.Watershed
            Dim fd As GridData = OnFrame(directionRaster)
            Return Result(RasterCompute.Watershed(fd, InputOn(sourceData, fd)))
        End Function
    End Class

    ''' <summary>Math and logical operators on rasters.</summary>
    Public Class RasterMathOps
        Inherits RasterAnalysis
        Implements IMathOp, ILogicalOp

        Public Function Divide(ByVal geoDataset1 As Object, ByVal geoDataset2 As Object) As IGeoDataset Implements IMathOp.Divide
            Return CellWise(New Object() {geoDataset1, geoDataset2}, False, Function(v) If(v(1) = 0, Double.NaN, v(0) / v(1)))
        End Function

        Public Function Float(ByVal geoDataset As Object) As IGeoDataset Implements IMathOp.Float
            Return CellWise(New Object() {geoDataset}, False, Function(v) v(0))
        End Function

        Public Function Int(ByVal geoDataset As Object) As IGeoDataset Implements IMathOp.Int
            Return CellWise(New Object() {geoDataset}, True, Function(v) v(0))
        End Function

        Public Function Negate(ByVal geoDataset As Object) As IGeoDataset Implements IMathOp.Negate
            Return CellWise(New Object() {geoDataset}, AllInteger(geoDataset), Function(v) -v(0))
        End Function

        ''' <summary>1 where the input is NoData, 0 elsewhere.</summary>
        Public Function IsNull(ByVal geoDataset As Object) As IGeoDataset Implements ILogicalOp.IsNull
            Return CellWise(New Object() {geoDataset}, True, Function(v) If(Double.IsNaN(v(0)), 1, 0))
        End Function
    End Class

    Public Class RasterMathOpsClass
        Inherits RasterMathOps
    End Class

    ''' <summary>Statistics of a value raster per zone (zones from a raster or burnt from features).</summary>
    Public Class RasterZonalOp
        Inherits RasterAnalysis
        Implements IZonalOp

        ''' <summary>Each cell of a zone gets the zone's statistic (maximum or minority; the mean for any other type).</summary>
        Public Function ZonalStatistics(ByVal zoneData As Object, ByVal valueRaster As Object, ByVal statisticsType As esriGeoAnalysisStatisticsEnum, Optional ByVal ignoreNoData As Boolean = True) As IGeoDataset Implements IZonalOp.ZonalStatistics
            Dim values As GridData = InputOn(valueRaster, MakeFrame(valueRaster))
            Dim zones As GridData = InputOn(zoneData, values)
            Dim stats As New Dictionary(Of Long, Double)
            For Each kv As KeyValuePair(Of Long, List(Of Double)) In RasterCompute.ZoneValues(zones, values, ignoreNoData)
                Dim s As Double = Double.NaN
                If kv.Value.Count > 0 Then
                    ' In this stub, Minimum, Sum, Range, Std and every other type besides Maximum
                    ' and Minority fall to the mean. ArcObjects computes each statistic type as it
                    ' is named.
                    Select Case statisticsType
                        Case esriGeoAnalysisStatisticsEnum.esriGeoAnalysisStatsMaximum : s = kv.Value.Max()
                        Case esriGeoAnalysisStatisticsEnum.esriGeoAnalysisStatsMinority : s = RasterCompute.Minority(kv.Value)
                        Case Else : s = kv.Value.Average()
                    End Select
                End If
                stats(kv.Key) = s
            Next
            Dim out As GridData = values.EmptyCopy(values.IsInteger)
            For r As Integer = 0 To out.NRows - 1
                For c As Integer = 0 To out.NCols - 1
                    If Not Double.IsNaN(zones.Values(r, c)) Then out.Values(r, c) = stats(CLng(Math.Round(zones.Values(r, c))))
                Next
            Next
            Return Result(out)
        End Function

        ''' <summary>A table with one row per zone: VALUE, COUNT, AREA, MIN, MAX, RANGE, MEAN, STD, SUM.</summary>
        Public Function ZonalStatisticsAsTable(ByVal zoneData As Object, ByVal valueRaster As Object, Optional ByVal ignoreNoData As Boolean = True) As ITable Implements IZonalOp.ZonalStatisticsAsTable
            Dim values As GridData = InputOn(valueRaster, MakeFrame(valueRaster))
            Dim zones As GridData = InputOn(zoneData, values)
            Dim rows As New List(Of Object())
            For Each kv As KeyValuePair(Of Long, List(Of Double)) In RasterCompute.ZoneValues(zones, values, ignoreNoData)
                Dim l As List(Of Double) = kv.Value
                If l.Count = 0 Then Continue For
                Dim mean As Double = l.Average()
                Dim std As Double = Math.Sqrt(Math.Max(0, l.Select(Function(x) x * x).Average() - mean * mean))
                rows.Add(New Object() {kv.Key, l.Count, l.Count * values.CellSize * values.CellSize, l.Min(), l.Max(), l.Max() - l.Min(), mean, std, l.Sum()})
            Next
            Return RasterStore.ScratchTable("ZonalSt", "VALUE INTEGER, COUNT INTEGER, AREA DOUBLE, MIN DOUBLE, MAX DOUBLE, RANGE DOUBLE, MEAN DOUBLE, STD DOUBLE, SUM DOUBLE", rows)
        End Function
    End Class

End Namespace
