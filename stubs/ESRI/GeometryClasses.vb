' Stand-in for ArcObjects (ESRI.ArcGIS.Geometry): the geometry classes (Point, Multipoint, Line, Path,
' Ring, Polyline, Polygon, Envelope, GeometryBag). Each keeps its vertices; lengths along curves are
' computed here, areas, centroids, relations, buffers and unions by NetTopologySuite on the converted
' geometry (GeometryConvert.vb). Coordinates are 2D: Z values are not kept. Projection between two
' defined coordinate systems is ProjNET's, from their WKT.

Imports NG = NetTopologySuite.Geometries

Namespace ESRI.ArcGIS.Geometry

    ''' <summary>A vertex of a point collection (a copy goes in and a copy comes out, as in ArcObjects).</summary>
    Friend Class Vertex
        Public X As Double
        Public Y As Double
        Public ID As Integer
        Public Sub New(ByVal x As Double, ByVal y As Double, Optional ByVal id As Integer = 0)
            Me.X = x
            Me.Y = y
            Me.ID = id
        End Sub
        Public Shared Function [Of](ByVal pPoint As IPoint) As Vertex
            Return New Vertex(pPoint.X, pPoint.Y, pPoint.ID)
        End Function
        Public Function ToPoint(ByVal pSR As ISpatialReference) As Point
            Dim pPoint As Point = NewPoint(X, Y, pSR)
            pPoint.ID = ID
            Return pPoint
        End Function
    End Class

    ''' <summary>Hands each coordinate of a geometry to a ProjNET transform.</summary>
    Friend Class ProjectFilter
        Implements NG.ICoordinateSequenceFilter
        Private ReadOnly m_Transform As ProjNet.CoordinateSystems.Transformations.MathTransform

        Public Sub New(ByVal pTransform As ProjNet.CoordinateSystems.Transformations.MathTransform)
            m_Transform = pTransform
        End Sub

        Public Sub Filter(ByVal seq As NG.CoordinateSequence, ByVal i As Integer) Implements NG.ICoordinateSequenceFilter.Filter
            Dim xy As Double() = m_Transform.Transform(New Double() {seq.GetX(i), seq.GetY(i)})
            seq.SetX(i, xy(0))
            seq.SetY(i, xy(1))
        End Sub

        Public ReadOnly Property Done() As Boolean Implements NG.ICoordinateSequenceFilter.Done
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property GeometryChanged() As Boolean Implements NG.ICoordinateSequenceFilter.GeometryChanged
            Get
                Return True
            End Get
        End Property
    End Class

    ''' <summary>What every geometry of the stand-in shares: spatial reference, extent, awareness flags, the NetTopologySuite operations.</summary>
    Public MustInherit Class GeometryBase
        Implements IGeometry, IZAware, IPointIDAware, ITopologicalOperator, IRelationalOperator, ITransform2D

        Friend MustOverride Function ToNtsGeometry() As NG.Geometry
        ''' <summary>Takes the shape of an NTS geometry (the result of an operation on this one).</summary>
        Friend MustOverride Sub Assign(ByVal g As NG.Geometry)
        Friend MustOverride Sub Shift(ByVal dx As Double, ByVal dy As Double)
        Public MustOverride ReadOnly Property GeometryType() As esriGeometryType Implements IGeometry.GeometryType

        Public Property SpatialReference() As ISpatialReference Implements IGeometry.SpatialReference
        Public Property ZAware() As Boolean Implements IZAware.ZAware
        Public Property PointIDAware() As Boolean Implements IPointIDAware.PointIDAware

        Public ReadOnly Property Envelope() As IEnvelope Implements IGeometry.Envelope
            Get
                Return NewEnvelope(ToNtsGeometry().EnvelopeInternal, SpatialReference)
            End Get
        End Property

        ''' <summary>Projects the coordinates into the new spatial reference (ProjNET, from both systems' WKT); a geometry of no defined system, or into none, only takes the new reference.</summary>
        Public Sub Project(ByVal newReferenceSystem As ISpatialReference) Implements IGeometry.Project
            Dim pFrom As SpatialReferenceBase = TryCast(SpatialReference, SpatialReferenceBase)
            Dim pTo As SpatialReferenceBase = TryCast(newReferenceSystem, SpatialReferenceBase)
            If pFrom IsNot Nothing AndAlso pTo IsNot Nothing AndAlso pFrom.Node IsNot Nothing AndAlso pTo.Node IsNot Nothing AndAlso pFrom.Wkt <> pTo.Wkt Then
                Dim pFactory As New ProjNet.CoordinateSystems.CoordinateSystemFactory()
                Dim g As NG.Geometry = ToNtsGeometry().Copy()
                g.Apply(New ProjectFilter(New ProjNet.CoordinateSystems.Transformations.CoordinateTransformationFactory().CreateFromCoordinateSystems(
                    pFactory.CreateFromWkt(WktOf(pFrom.Node)), pFactory.CreateFromWkt(WktOf(pTo.Node))).MathTransform))
                Assign(g)
            End If
            SpatialReference = newReferenceSystem
        End Sub

        ''' <summary>Z values are not kept by the stand-in, so there is nothing to drop.</summary>
        Public Sub DropZs() Implements IZAware.DropZs
        End Sub

        Public Function Buffer(ByVal distance As Double) As IGeometry Implements ITopologicalOperator.Buffer
            Return FromNts(ToNtsGeometry().Buffer(distance), SpatialReference)
        End Function

        ''' <summary>Makes the geometry valid (rings closed and oriented, self-intersections resolved).</summary>
        Public Sub Simplify() Implements ITopologicalOperator.Simplify
            Assign(NetTopologySuite.Geometries.Utilities.GeometryFixer.Fix(ToNtsGeometry()))
        End Sub

        ''' <summary>Makes this geometry the union of the geometries of the enumeration.</summary>
        Public Sub ConstructUnion(ByVal geometries As IEnumGeometry) Implements ITopologicalOperator.ConstructUnion
            Dim list As New List(Of NG.Geometry)
            geometries.Reset()
            Dim pGeom As IGeometry = geometries.Next()
            Do Until pGeom Is Nothing
                list.Add(ToNts(pGeom))
                pGeom = geometries.Next()
            Loop
            Assign(NetTopologySuite.Operation.Union.UnaryUnionOp.Union(list))
        End Sub

        Public Function Union(ByVal other As IGeometry) As IGeometry Implements ITopologicalOperator.Union
            Return FromNts(ToNtsGeometry().Union(ToNts(other)), SpatialReference)
        End Function

        Public ReadOnly Property Boundary() As IGeometry Implements ITopologicalOperator.Boundary
            Get
                Return FromNts(ToNtsGeometry().Boundary, SpatialReference)
            End Get
        End Property

        Public Function Contains(ByVal other As IGeometry) As Boolean Implements IRelationalOperator.Contains
            Return ToNtsGeometry().Contains(ToNts(other))
        End Function

        Public Function Touches(ByVal other As IGeometry) As Boolean Implements IRelationalOperator.Touches
            Return ToNtsGeometry().Touches(ToNts(other))
        End Function

        Public Sub Move(ByVal dx As Double, ByVal dy As Double) Implements ITransform2D.Move
            Shift(dx, dy)
        End Sub
    End Class

    Public Class Point
        Inherits GeometryBase
        Implements IPoint

        Private m_X As Double = Double.NaN
        Private m_Y As Double = Double.NaN

        Public Property X() As Double Implements IPoint.X
            Get
                Return m_X
            End Get
            Set(ByVal value As Double)
                m_X = value
            End Set
        End Property

        Public Property Y() As Double Implements IPoint.Y
            Get
                Return m_Y
            End Get
            Set(ByVal value As Double)
                m_Y = value
            End Set
        End Property

        Public Property ID() As Integer Implements IPoint.ID

        Public Sub PutCoords(ByVal X As Double, ByVal Y As Double) Implements IPoint.PutCoords
            m_X = X
            m_Y = Y
        End Sub

        ''' <summary>-1, 0 or 1 as this point comes before, equals or comes after the other (by X, then Y).</summary>
        Public Function Compare(ByVal otherPoint As IPoint) As Integer Implements IPoint.Compare
            If m_X <> otherPoint.X Then Return If(m_X < otherPoint.X, -1, 1)
            If m_Y <> otherPoint.Y Then Return If(m_Y < otherPoint.Y, -1, 1)
            Return 0
        End Function

        Public Overrides ReadOnly Property GeometryType() As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryPoint
            End Get
        End Property

        Friend ReadOnly Property IsEmpty() As Boolean
            Get
                Return Double.IsNaN(m_X) OrElse Double.IsNaN(m_Y)
            End Get
        End Property

        Friend Overrides Function ToNtsGeometry() As NG.Geometry
            If IsEmpty Then Return Factory.CreatePoint()
            Return Factory.CreatePoint(New NG.Coordinate(m_X, m_Y))
        End Function

        ''' <summary>Takes the first coordinate of the result (a union of points keeps the first).</summary>
        Friend Overrides Sub Assign(ByVal g As NG.Geometry)
            If g.IsEmpty Then
                PutCoords(Double.NaN, Double.NaN)
            Else
                PutCoords(g.Coordinate.X, g.Coordinate.Y)
            End If
        End Sub

        Friend Overrides Sub Shift(ByVal dx As Double, ByVal dy As Double)
            PutCoords(m_X + dx, m_Y + dy)
        End Sub
    End Class

    Public Class PointClass
        Inherits Point
    End Class

    ''' <summary>The enumeration of the vertices of a point collection (each vertex handed out as a new point).</summary>
    Public Class EnumVertex
        Implements IEnumVertex

        Private ReadOnly m_Parts As List(Of List(Of Vertex))
        Private ReadOnly m_SR As ISpatialReference
        Private ReadOnly m_Index As New List(Of Integer())
        Private m_Pos As Integer = -1

        Friend Sub New(ByVal pParts As List(Of List(Of Vertex)), ByVal pSR As ISpatialReference)
            m_Parts = pParts
            m_SR = pSR
            For i As Integer = 0 To pParts.Count - 1
                For j As Integer = 0 To pParts(i).Count - 1
                    m_Index.Add(New Integer() {i, j})
                Next
            Next
        End Sub

        Private Sub Report(ByRef outPoint As IPoint, ByRef partIndex As Integer, ByRef vertexIndex As Integer)
            If m_Pos < 0 OrElse m_Pos >= m_Index.Count Then
                outPoint = Nothing
                partIndex = -1
                vertexIndex = -1
            Else
                partIndex = m_Index(m_Pos)(0)
                vertexIndex = m_Index(m_Pos)(1)
                outPoint = m_Parts(partIndex)(vertexIndex).ToPoint(m_SR)
            End If
        End Sub

        Public Sub [Next](ByRef outPoint As IPoint, ByRef partIndex As Integer, ByRef vertexIndex As Integer) Implements IEnumVertex.Next
            m_Pos = Math.Min(m_Pos + 1, m_Index.Count)
            Report(outPoint, partIndex, vertexIndex)
        End Sub

        Public Sub Previous(ByRef outPoint As IPoint, ByRef partIndex As Integer, ByRef vertexIndex As Integer) Implements IEnumVertex.Previous
            m_Pos = Math.Max(m_Pos - 1, -1)
            Report(outPoint, partIndex, vertexIndex)
        End Sub

        Public Sub Reset() Implements IEnumVertex.Reset
            m_Pos = -1
        End Sub

        Public Sub ResetToEnd() Implements IEnumVertex.ResetToEnd
            m_Pos = m_Index.Count
        End Sub
    End Class

    ''' <summary>Lengths and positions along a run of parts, done on the vertices.</summary>
    Friend Module CurveMath

        Private Function Segments(ByVal pParts As IEnumerable(Of List(Of Vertex))) As List(Of Double())
            Dim segs As New List(Of Double())
            For Each vs As List(Of Vertex) In pParts
                For i As Integer = 1 To vs.Count - 1
                    segs.Add(New Double() {vs(i - 1).X, vs(i - 1).Y, vs(i).X, vs(i).Y})
                Next
            Next
            Return segs
        End Function

        Private Function SegLength(ByVal s As Double()) As Double
            Return Math.Sqrt((s(2) - s(0)) ^ 2 + (s(3) - s(1)) ^ 2)
        End Function

        Friend Function LengthOf(ByVal pParts As IEnumerable(Of List(Of Vertex))) As Double
            Dim total As Double = 0
            For Each s As Double() In Segments(pParts)
                total += SegLength(s)
            Next
            Return total
        End Function

        ''' <summary>
        ''' The point at a distance (or ratio of the length) along the parts. Before the start or past
        ''' the end it lies on the first or last segment extended when the extension asks for it,
        ''' otherwise on the start or end point.
        ''' </summary>
        Friend Sub PointAlong(ByVal pParts As IEnumerable(Of List(Of Vertex)), ByVal extension As esriSegmentExtension, ByVal distance As Double, ByVal asRatio As Boolean, ByVal outPoint As IPoint)
            Dim segs As List(Of Double()) = Segments(pParts)
            If segs.Count = 0 Then
                For Each vs As List(Of Vertex) In pParts
                    If vs.Count > 0 Then outPoint.PutCoords(vs(0).X, vs(0).Y)
                    Exit For
                Next
                Return
            End If
            Dim total As Double = LengthOf(pParts)
            Dim d As Double = If(asRatio, distance * total, distance)
            Dim bFrom As Boolean = (extension And 5) <> 0
            Dim bTo As Boolean = (extension And 10) <> 0
            Dim s As Double()
            If d <= 0 Then
                s = segs(0)
                Dim t As Double = If(bFrom AndAlso SegLength(s) > 0, d / SegLength(s), 0)
                outPoint.PutCoords(s(0) + t * (s(2) - s(0)), s(1) + t * (s(3) - s(1)))
                Return
            End If
            If d >= total Then
                s = segs(segs.Count - 1)
                Dim t As Double = If(bTo AndAlso SegLength(s) > 0, (d - total) / SegLength(s), 0)
                outPoint.PutCoords(s(2) + t * (s(2) - s(0)), s(3) + t * (s(3) - s(1)))
                Return
            End If
            Dim acc As Double = 0
            For Each s In segs
                Dim len As Double = SegLength(s)
                If len > 0 AndAlso d <= acc + len Then
                    Dim t As Double = (d - acc) / len
                    outPoint.PutCoords(s(0) + t * (s(2) - s(0)), s(1) + t * (s(3) - s(1)))
                    Return
                End If
                acc += len
            Next
        End Sub

        ''' <summary>The nearest point on the parts to a point, its distance along them, its distance from them and whether the point lies right of them.</summary>
        Friend Sub NearestPoint(ByVal pParts As IEnumerable(Of List(Of Vertex)), ByVal x As Double, ByVal y As Double, ByVal outPoint As IPoint, ByRef distanceAlongCurve As Double, ByRef distanceFromCurve As Double, ByRef bRightSide As Boolean)
            Dim best As Double = Double.MaxValue
            Dim acc As Double = 0
            For Each s As Double() In Segments(pParts)
                Dim len As Double = SegLength(s)
                Dim dx As Double = s(2) - s(0)
                Dim dy As Double = s(3) - s(1)
                Dim t As Double = 0
                If len > 0 Then t = Math.Max(0, Math.Min(1, ((x - s(0)) * dx + (y - s(1)) * dy) / (len * len)))
                Dim qx As Double = s(0) + t * dx
                Dim qy As Double = s(1) + t * dy
                Dim dist As Double = Math.Sqrt((x - qx) ^ 2 + (y - qy) ^ 2)
                If dist < best Then
                    best = dist
                    distanceAlongCurve = acc + t * len
                    bRightSide = dx * (y - s(1)) - dy * (x - s(0)) < 0
                    outPoint.PutCoords(qx, qy)
                End If
                acc += len
            Next
            distanceFromCurve = best
        End Sub
    End Module

    ''' <summary>A geometry made of one list of vertices (a multipoint, a path or a ring): its point
    ''' collection and its move.</summary>
    Public MustInherit Class VertexGeometry
        Inherits GeometryBase
        Implements IPointCollection

        Friend ReadOnly Vertices As New List(Of Vertex)

        Public Sub AddPoint(ByVal inPoint As IPoint, Optional ByVal before As Object = Nothing, Optional ByVal after As Object = Nothing) Implements IPointCollection.AddPoint
            ' The before and after arguments are ignored in this stub, so the point is always
            ' appended at the end of the vertex list; ArcObjects inserts it before or after the
            ' vertex index that either argument gives.
            Vertices.Add(Vertex.Of(inPoint))
        End Sub

        Public Sub RemovePoints(ByVal index As Integer, ByVal count As Integer) Implements IPointCollection.RemovePoints
            Vertices.RemoveRange(index, count)
        End Sub

        Public ReadOnly Property EnumVertices() As IEnumVertex Implements IPointCollection.EnumVertices
            Get
                Return New EnumVertex(New List(Of List(Of Vertex)) From {Vertices}, SpatialReference)
            End Get
        End Property

        Public ReadOnly Property Point(ByVal index As Integer) As IPoint Implements IPointCollection.Point
            Get
                Return Vertices(index).ToPoint(SpatialReference)
            End Get
        End Property

        Public ReadOnly Property PointCount() As Integer Implements IPointCollection.PointCount
            Get
                Return Vertices.Count
            End Get
        End Property

        Friend Overrides Sub Shift(ByVal dx As Double, ByVal dy As Double)
            For Each v As Vertex In Vertices
                v.X += dx
                v.Y += dy
            Next
        End Sub
    End Class

    Public Class Multipoint
        Inherits VertexGeometry
        Implements IMultipoint

        Public Overrides ReadOnly Property GeometryType() As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryMultipoint
            End Get
        End Property

        Friend Overrides Function ToNtsGeometry() As NG.Geometry
            Dim pts As New List(Of NG.Point)
            For Each v As Vertex In Vertices
                pts.Add(Factory.CreatePoint(New NG.Coordinate(v.X, v.Y)))
            Next
            Return Factory.CreateMultiPoint(pts.ToArray())
        End Function

        Friend Overrides Sub Assign(ByVal g As NG.Geometry)
            Vertices.Clear()
            For Each c As NG.Coordinate In g.Coordinates
                Vertices.Add(New Vertex(c.X, c.Y))
            Next
        End Sub
    End Class

    ''' <summary>A straight segment from one point to another.</summary>
    Public Class Line
        Inherits GeometryBase
        Implements ILine

        Friend ReadOnly Vertices As New List(Of Vertex) From {New Vertex(Double.NaN, Double.NaN), New Vertex(Double.NaN, Double.NaN)}

        Public Overrides ReadOnly Property GeometryType() As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryLine
            End Get
        End Property

        Public Sub PutCoords(ByVal from As IPoint, ByVal [to] As IPoint) Implements ILine.PutCoords
            Vertices(0) = Vertex.Of(from)
            Vertices(1) = Vertex.Of([to])
        End Sub

        Public ReadOnly Property FromPoint() As IPoint Implements ICurve.FromPoint
            Get
                Return Vertices(0).ToPoint(SpatialReference)
            End Get
        End Property

        Public ReadOnly Property ToPoint() As IPoint Implements ICurve.ToPoint
            Get
                Return Vertices(1).ToPoint(SpatialReference)
            End Get
        End Property

        Public ReadOnly Property Length() As Double Implements ICurve.Length
            Get
                Return LengthOf({Vertices})
            End Get
        End Property

        Public Sub QueryPoint(ByVal extension As esriSegmentExtension, ByVal distanceAlongCurve As Double, ByVal asRatio As Boolean, ByVal outPoint As IPoint) Implements ICurve.QueryPoint
            PointAlong({Vertices}, extension, distanceAlongCurve, asRatio, outPoint)
            outPoint.SpatialReference = SpatialReference
        End Sub

        Friend Overrides Function ToNtsGeometry() As NG.Geometry
            Return LineOf(Vertices)
        End Function

        Friend Overrides Sub Assign(ByVal g As NG.Geometry)
            Dim coords As NG.Coordinate() = g.Coordinates
            If coords.Length = 0 Then Return
            Vertices(0) = New Vertex(coords(0).X, coords(0).Y)
            Vertices(1) = New Vertex(coords(coords.Length - 1).X, coords(coords.Length - 1).Y)
        End Sub

        Friend Overrides Sub Shift(ByVal dx As Double, ByVal dy As Double)
            For Each v As Vertex In Vertices
                v.X += dx
                v.Y += dy
            Next
        End Sub
    End Class

    ''' <summary>A connected run of vertices: the part of a polyline (Path) or of a polygon (Ring).</summary>
    Public MustInherit Class CurvePart
        Inherits VertexGeometry
        Implements IPath, ISegmentCollection

        Public ReadOnly Property FromPoint() As IPoint Implements ICurve.FromPoint
            Get
                Return Vertices(0).ToPoint(SpatialReference)
            End Get
        End Property

        Public ReadOnly Property ToPoint() As IPoint Implements ICurve.ToPoint
            Get
                Return Vertices(Vertices.Count - 1).ToPoint(SpatialReference)
            End Get
        End Property

        Public ReadOnly Property Length() As Double Implements ICurve.Length
            Get
                Return LengthOf({Vertices})
            End Get
        End Property

        Public Sub QueryPoint(ByVal extension As esriSegmentExtension, ByVal distanceAlongCurve As Double, ByVal asRatio As Boolean, ByVal outPoint As IPoint) Implements ICurve.QueryPoint
            PointAlong({Vertices}, extension, distanceAlongCurve, asRatio, outPoint)
            outPoint.SpatialReference = SpatialReference
        End Sub

        ''' <summary>Adds a segment at the end: its start point when the part does not already end there, then its end point.</summary>
        Public Sub AddSegment(ByVal inSegment As ISegment, Optional ByVal before As Object = Nothing, Optional ByVal after As Object = Nothing) Implements ISegmentCollection.AddSegment
            ' The before and after arguments are ignored in this stub, so the segment always goes
            ' at the end of the part; ArcObjects inserts it before or after the segment index that
            ' either argument gives.
            Dim pFrom As IPoint = inSegment.FromPoint
            If Vertices.Count = 0 OrElse Vertices(Vertices.Count - 1).X <> pFrom.X OrElse Vertices(Vertices.Count - 1).Y <> pFrom.Y Then
                Vertices.Add(Vertex.Of(pFrom))
            End If
            Vertices.Add(Vertex.Of(inSegment.ToPoint))
        End Sub

        Friend Overrides Sub Assign(ByVal g As NG.Geometry)
            Vertices.Clear()
            If g.IsEmpty Then Return
            Dim coords As NG.Coordinate() = g.GetGeometryN(0).Coordinates
            If TypeOf g.GetGeometryN(0) Is NG.Polygon Then coords = DirectCast(g.GetGeometryN(0), NG.Polygon).ExteriorRing.Coordinates
            For Each c As NG.Coordinate In coords
                Vertices.Add(New Vertex(c.X, c.Y))
            Next
        End Sub
    End Class

    Public Class Path
        Inherits CurvePart

        Public Overrides ReadOnly Property GeometryType() As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryPath
            End Get
        End Property

        Friend Overrides Function ToNtsGeometry() As NG.Geometry
            Return LineOf(Vertices)
        End Function
    End Class

    Public Class Ring
        Inherits CurvePart
        Implements IRing

        Public Overrides ReadOnly Property GeometryType() As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryRing
            End Get
        End Property

        ''' <summary>The area the ring encloses.</summary>
        Friend Overrides Function ToNtsGeometry() As NG.Geometry
            Return PolygonOf({Vertices})
        End Function
    End Class

    ''' <summary>A geometry made of parts (paths of a polyline, rings of a polygon); its point collection runs through all parts.</summary>
    Public MustInherit Class Polycurve
        Inherits GeometryBase
        Implements IPolycurve, IPointCollection, IGeometryCollection, ISegmentCollection

        Friend ReadOnly Parts As New List(Of CurvePart)
        Friend MustOverride Function NewPart() As CurvePart

        Friend Function PartVertices() As List(Of List(Of Vertex))
            Dim list As New List(Of List(Of Vertex))
            For Each p As CurvePart In Parts
                list.Add(p.Vertices)
            Next
            Return list
        End Function

        ''' <summary>The part and the index in it of a vertex numbered through all parts.</summary>
        Private Function Locate(ByVal index As Integer, ByRef iInPart As Integer) As CurvePart
            For Each p As CurvePart In Parts
                If index < p.Vertices.Count Then
                    iInPart = index
                    Return p
                End If
                index -= p.Vertices.Count
            Next
            Throw New ArgumentOutOfRangeException("index")
        End Function

        Public ReadOnly Property FromPoint() As IPoint Implements ICurve.FromPoint
            Get
                Return Parts(0).FromPoint
            End Get
        End Property

        Public ReadOnly Property ToPoint() As IPoint Implements ICurve.ToPoint
            Get
                Return Parts(Parts.Count - 1).ToPoint
            End Get
        End Property

        Public ReadOnly Property Length() As Double Implements ICurve.Length
            Get
                Return ToNtsGeometry().Length
            End Get
        End Property

        ''' <summary>The point at a distance along the parts taken one after the other.</summary>
        Public Sub QueryPoint(ByVal extension As esriSegmentExtension, ByVal distanceAlongCurve As Double, ByVal asRatio As Boolean, ByVal outPoint As IPoint) Implements ICurve.QueryPoint
            PointAlong(PartVertices(), extension, distanceAlongCurve, asRatio, outPoint)
            outPoint.SpatialReference = SpatialReference
        End Sub

        ''' <summary>
        ''' The before and after arguments are ignored in this stub, so the point is always appended
        ''' to the last part; ArcObjects inserts it before or after the vertex index that either
        ''' argument gives.
        ''' </summary>
        Public Sub AddPoint(ByVal inPoint As IPoint, Optional ByVal before As Object = Nothing, Optional ByVal after As Object = Nothing) Implements IPointCollection.AddPoint
            If Parts.Count = 0 Then Parts.Add(NewPart())
            Parts(Parts.Count - 1).Vertices.Add(Vertex.Of(inPoint))
        End Sub

        Public Sub RemovePoints(ByVal index As Integer, ByVal count As Integer) Implements IPointCollection.RemovePoints
            For k As Integer = 1 To count
                Dim i As Integer
                Locate(index, i).Vertices.RemoveAt(i)
            Next
        End Sub

        Public ReadOnly Property EnumVertices() As IEnumVertex Implements IPointCollection.EnumVertices
            Get
                Return New EnumVertex(PartVertices(), SpatialReference)
            End Get
        End Property

        Public ReadOnly Property Point(ByVal index As Integer) As IPoint Implements IPointCollection.Point
            Get
                Dim i As Integer
                Return Locate(index, i).Vertices(i).ToPoint(SpatialReference)
            End Get
        End Property

        Public ReadOnly Property PointCount() As Integer Implements IPointCollection.PointCount
            Get
                Dim n As Integer = 0
                For Each p As CurvePart In Parts
                    n += p.Vertices.Count
                Next
                Return n
            End Get
        End Property

        ''' <summary>Adds a part (the part object itself, as ArcObjects does); a polycurve adds its parts, a segment a new part.</summary>
        Public Sub AddGeometry(ByVal inGeometry As IGeometry, Optional ByVal before As Object = Nothing, Optional ByVal after As Object = Nothing) Implements IGeometryCollection.AddGeometry
            ' The before and after arguments are ignored in this stub, so the new part or parts
            ' always go after the existing ones; ArcObjects inserts them before or after the part
            ' index that either argument gives.
            If TypeOf inGeometry Is CurvePart Then
                Parts.Add(DirectCast(inGeometry, CurvePart))
            ElseIf TypeOf inGeometry Is Polycurve Then
                Parts.AddRange(DirectCast(inGeometry, Polycurve).Parts)
            Else
                Dim pPart As CurvePart = NewPart()
                pPart.AddSegment(DirectCast(inGeometry, ISegment))
                Parts.Add(pPart)
            End If
        End Sub

        Public ReadOnly Property Geometry(ByVal index As Integer) As IGeometry Implements IGeometryCollection.Geometry
            Get
                Parts(index).SpatialReference = SpatialReference
                Return Parts(index)
            End Get
        End Property

        Public ReadOnly Property GeometryCount() As Integer Implements IGeometryCollection.GeometryCount
            Get
                Return Parts.Count
            End Get
        End Property

        ''' <summary>
        ''' The before and after arguments are ignored in this stub, so the segment always goes at
        ''' the end of the last part; ArcObjects inserts it before or after the segment index that
        ''' either argument gives.
        ''' </summary>
        Public Sub AddSegment(ByVal inSegment As ISegment, Optional ByVal before As Object = Nothing, Optional ByVal after As Object = Nothing) Implements ISegmentCollection.AddSegment
            If Parts.Count = 0 Then Parts.Add(NewPart())
            Parts(Parts.Count - 1).AddSegment(inSegment)
        End Sub

        Friend Overrides Sub Assign(ByVal g As NG.Geometry)
            Parts.Clear()
            Dim pOther As IGeometry = FromNts(g)
            If pOther.GetType() Is Me.GetType() Then Parts.AddRange(DirectCast(pOther, Polycurve).Parts)
        End Sub

        Friend Overrides Sub Shift(ByVal dx As Double, ByVal dy As Double)
            For Each p As CurvePart In Parts
                p.Shift(dx, dy)
            Next
        End Sub
    End Class

    Public Class Polyline
        Inherits Polycurve
        Implements IPolyline

        Friend Overrides Function NewPart() As CurvePart
            Return New Path()
        End Function

        Public Overrides ReadOnly Property GeometryType() As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryPolyline
            End Get
        End Property

        ''' <summary>The nearest point of the polyline to inPoint, its distance along the polyline (a ratio of the length when asRatio), its distance from it and whether inPoint lies right of it.</summary>
        Public Sub QueryPointAndDistance(ByVal extension As esriSegmentExtension, ByVal inPoint As IPoint, ByVal asRatio As Boolean, ByVal outPoint As IPoint, ByRef distanceAlongCurve As Double, ByRef distanceFromCurve As Double, ByRef bRightSide As Boolean) Implements IPolyline.QueryPointAndDistance
            ' The extension argument is ignored in this stub, so the nearest point always lies on
            ' the parts themselves; ArcObjects can place it on the first or last segment extended
            ' past the ends when the extension asks for that.
            NearestPoint(PartVertices(), inPoint.X, inPoint.Y, outPoint, distanceAlongCurve, distanceFromCurve, bRightSide)
            outPoint.SpatialReference = SpatialReference
            If asRatio Then
                Dim total As Double = LengthOf(PartVertices())
                distanceAlongCurve = If(total > 0, distanceAlongCurve / total, 0)
            End If
        End Sub

        Friend Overrides Function ToNtsGeometry() As NG.Geometry
            If Parts.Count = 1 Then Return LineOf(Parts(0).Vertices)
            Dim lines As New List(Of NG.LineString)
            For Each p As CurvePart In Parts
                lines.Add(LineOf(p.Vertices))
            Next
            Return Factory.CreateMultiLineString(lines.ToArray())
        End Function
    End Class

    Public Class Polygon
        Inherits Polycurve
        Implements IPolygon, IArea

        Friend Overrides Function NewPart() As CurvePart
            Return New Ring()
        End Function

        Public Overrides ReadOnly Property GeometryType() As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryPolygon
            End Get
        End Property

        ''' <summary>Closes each ring by repeating its first vertex at the end when it is not there.</summary>
        Public Sub Close() Implements IPolygon.Close
            For Each p As CurvePart In Parts
                Dim vs As List(Of Vertex) = p.Vertices
                If vs.Count > 0 AndAlso (vs(0).X <> vs(vs.Count - 1).X OrElse vs(0).Y <> vs(vs.Count - 1).Y) Then
                    vs.Add(New Vertex(vs(0).X, vs(0).Y, vs(0).ID))
                End If
            Next
        End Sub

        Public ReadOnly Property Area() As Double Implements IArea.Area
            Get
                Return ToNtsGeometry().Area
            End Get
        End Property

        Public ReadOnly Property Centroid() As IPoint Implements IArea.Centroid
            Get
                Return DirectCast(FromNts(ToNtsGeometry().Centroid, SpatialReference), IPoint)
            End Get
        End Property

        ''' <summary>A point inside the polygon (NetTopologySuite's interior point).</summary>
        Public ReadOnly Property LabelPoint() As IPoint Implements IArea.LabelPoint
            Get
                Return DirectCast(FromNts(ToNtsGeometry().InteriorPoint, SpatialReference), IPoint)
            End Get
        End Property

        Public Sub QueryLabelPoint(ByVal labelPoint As IPoint) Implements IArea.QueryLabelPoint
            Dim pLabel As IPoint = Me.LabelPoint
            labelPoint.PutCoords(pLabel.X, pLabel.Y)
            labelPoint.SpatialReference = SpatialReference
        End Sub

        Friend Overrides Function ToNtsGeometry() As NG.Geometry
            Return PolygonOf(PartVertices())
        End Function
    End Class

    Public Class Envelope
        Inherits GeometryBase
        Implements IEnvelope

        Private m_Empty As Boolean = True
        Private m_Coords As Double() = {0, 0, 0, 0}

        Private Sub SetCoord(ByVal i As Integer, ByVal value As Double)
            m_Coords(i) = value
            m_Empty = False
        End Sub

        Public Property XMin() As Double Implements IEnvelope.XMin
            Get
                Return m_Coords(0)
            End Get
            Set(ByVal value As Double)
                SetCoord(0, value)
            End Set
        End Property

        Public Property YMin() As Double Implements IEnvelope.YMin
            Get
                Return m_Coords(1)
            End Get
            Set(ByVal value As Double)
                SetCoord(1, value)
            End Set
        End Property

        Public Property XMax() As Double Implements IEnvelope.XMax
            Get
                Return m_Coords(2)
            End Get
            Set(ByVal value As Double)
                SetCoord(2, value)
            End Set
        End Property

        Public Property YMax() As Double Implements IEnvelope.YMax
            Get
                Return m_Coords(3)
            End Get
            Set(ByVal value As Double)
                SetCoord(3, value)
            End Set
        End Property

        Public Overrides ReadOnly Property GeometryType() As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryEnvelope
            End Get
        End Property

        Friend ReadOnly Property IsEmpty() As Boolean
            Get
                Return m_Empty
            End Get
        End Property

        Public ReadOnly Property Width() As Double Implements IEnvelope.Width
            Get
                Return XMax - XMin
            End Get
        End Property

        Public ReadOnly Property Height() As Double Implements IEnvelope.Height
            Get
                Return YMax - YMin
            End Get
        End Property

        Public Sub PutCoords(ByVal dXMin As Double, ByVal dYMin As Double, ByVal dXMax As Double, ByVal dYMax As Double) Implements IEnvelope.PutCoords
            XMin = dXMin
            YMin = dYMin
            XMax = dXMax
            YMax = dYMax
            m_Empty = False
        End Sub

        ''' <summary>Grows the envelope by dx and dy on each side in all, about its centre; as a ratio they scale width and height.</summary>
        Public Sub Expand(ByVal dx As Double, ByVal dy As Double, ByVal asRatio As Boolean) Implements IEnvelope.Expand
            Dim w As Double = If(asRatio, Width * dx, Width + dx)
            Dim h As Double = If(asRatio, Height * dy, Height + dy)
            Dim cx As Double = (XMin + XMax) / 2
            Dim cy As Double = (YMin + YMax) / 2
            PutCoords(cx - w / 2, cy - h / 2, cx + w / 2, cy + h / 2)
        End Sub

        Friend Overrides Function ToNtsGeometry() As NG.Geometry
            If IsEmpty Then Return Factory.CreatePolygon()
            Return Factory.ToGeometry(New NG.Envelope(XMin, XMax, YMin, YMax))
        End Function

        Friend Overrides Sub Assign(ByVal g As NG.Geometry)
            Dim e As NG.Envelope = g.EnvelopeInternal
            If e.IsNull Then
                m_Coords = New Double() {0, 0, 0, 0}
                m_Empty = True
            Else
                PutCoords(e.MinX, e.MinY, e.MaxX, e.MaxY)
            End If
        End Sub

        Friend Overrides Sub Shift(ByVal dx As Double, ByVal dy As Double)
            PutCoords(XMin + dx, YMin + dy, XMax + dx, YMax + dy)
        End Sub
    End Class

    Public Class EnvelopeClass
        Inherits Envelope
    End Class

    ''' <summary>A collection of geometries of any kind (held by reference); also enumerates them.</summary>
    Public Class GeometryBag
        Inherits GeometryBase
        Implements IGeometryBag, IGeometryCollection, IEnumGeometry

        Private ReadOnly m_List As New List(Of IGeometry)
        Private m_Pos As Integer

        Public Overrides ReadOnly Property GeometryType() As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryBag
            End Get
        End Property

        ''' <summary>
        ''' The before and after arguments are ignored in this stub, so the geometry is always
        ''' appended at the end of the bag; ArcObjects inserts it before or after the index that
        ''' either argument gives.
        ''' </summary>
        Public Sub AddGeometry(ByVal inGeometry As IGeometry, Optional ByVal before As Object = Nothing, Optional ByVal after As Object = Nothing) Implements IGeometryCollection.AddGeometry
            m_List.Add(inGeometry)
        End Sub

        Public ReadOnly Property Geometry(ByVal index As Integer) As IGeometry Implements IGeometryCollection.Geometry
            Get
                Return m_List(index)
            End Get
        End Property

        Public ReadOnly Property GeometryCount() As Integer Implements IGeometryCollection.GeometryCount
            Get
                Return m_List.Count
            End Get
        End Property

        Public Function [Next]() As IGeometry Implements IEnumGeometry.Next
            If m_Pos >= m_List.Count Then Return Nothing
            m_Pos += 1
            Return m_List(m_Pos - 1)
        End Function

        Public Sub Reset() Implements IEnumGeometry.Reset
            m_Pos = 0
        End Sub

        Friend Overrides Function ToNtsGeometry() As NG.Geometry
            Dim list As New List(Of NG.Geometry)
            For Each pGeom As IGeometry In m_List
                list.Add(ToNts(pGeom))
            Next
            Return Factory.CreateGeometryCollection(list.ToArray())
        End Function

        Friend Overrides Sub Assign(ByVal g As NG.Geometry)
            m_List.Clear()
            For i As Integer = 0 To g.NumGeometries - 1
                m_List.Add(FromNts(g.GetGeometryN(i), SpatialReference))
            Next
        End Sub

        Friend Overrides Sub Shift(ByVal dx As Double, ByVal dy As Double)
            For Each pGeom As IGeometry In m_List
                DirectCast(pGeom, GeometryBase).Shift(dx, dy)
            Next
        End Sub
    End Class

End Namespace
