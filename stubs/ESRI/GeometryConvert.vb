' Stand-in for ArcObjects (ESRI.ArcGIS.Geometry): the bridge between the geometry classes of this
' stand-in and NetTopologySuite, which does the geometric work (lengths, areas, buffers, unions,
' spatial relations), and between spatial references and the WKT text of a .prj file.

Imports NG = NetTopologySuite.Geometries

Namespace ESRI.ArcGIS.Geometry

    Public Module GeometryConvert

        Friend ReadOnly Factory As New NG.GeometryFactory()

        ''' <summary>The NetTopologySuite geometry of a geometry of this stand-in (Nothing gives Nothing).</summary>
        Public Function ToNts(ByVal pGeometry As IGeometry) As NG.Geometry
            If pGeometry Is Nothing Then Return Nothing
            Return DirectCast(pGeometry, GeometryBase).ToNtsGeometry()
        End Function

        ''' <summary>
        ''' A geometry of this stand-in from a NetTopologySuite geometry: Point to Point,
        ''' LineString/MultiLineString to Polyline, Polygon/MultiPolygon to Polygon (outer rings
        ''' clockwise, holes anticlockwise, as ArcObjects keeps them), MultiPoint to Multipoint, any
        ''' other collection to a GeometryBag.
        ''' </summary>
        Public Function FromNts(ByVal g As NG.Geometry, Optional ByVal pSR As ISpatialReference = Nothing) As IGeometry
            If g Is Nothing Then Return Nothing
            Dim pResult As GeometryBase
            If TypeOf g Is NG.Point Then
                Dim pPoint As New Point()
                If Not g.IsEmpty Then pPoint.PutCoords(g.Coordinate.X, g.Coordinate.Y)
                pResult = pPoint
            ElseIf TypeOf g Is NG.MultiPoint Then
                Dim pMulti As New Multipoint()
                For Each c As NG.Coordinate In g.Coordinates
                    pMulti.Vertices.Add(New Vertex(c.X, c.Y))
                Next
                pResult = pMulti
            ElseIf TypeOf g Is NG.LineString OrElse TypeOf g Is NG.MultiLineString Then
                Dim pPolyline As New Polyline()
                For i As Integer = 0 To g.NumGeometries - 1
                    Dim pPath As New Path()
                    AddCoordinates(pPath.Vertices, g.GetGeometryN(i).Coordinates)
                    pPolyline.Parts.Add(pPath)
                Next
                pResult = pPolyline
            ElseIf TypeOf g Is NG.Polygon OrElse TypeOf g Is NG.MultiPolygon Then
                Dim pPolygon As New Polygon()
                For i As Integer = 0 To g.NumGeometries - 1
                    Dim p As NG.Polygon = DirectCast(g.GetGeometryN(i), NG.Polygon)
                    If p.IsEmpty Then Continue For
                    pPolygon.Parts.Add(RingOf(p.ExteriorRing, True))
                    For Each h As NG.LineString In p.InteriorRings
                        pPolygon.Parts.Add(RingOf(h, False))
                    Next
                Next
                pResult = pPolygon
            Else
                Dim pBag As New GeometryBag()
                For i As Integer = 0 To g.NumGeometries - 1
                    pBag.AddGeometry(FromNts(g.GetGeometryN(i), pSR))
                Next
                pResult = pBag
            End If
            pResult.SpatialReference = pSR
            Return pResult
        End Function

        ''' <summary>The spatial reference an ESRI .prj text (WKT) describes: PROJCS gives a projected system with its linear unit, GEOGCS a geographic one, empty text an unknown system.</summary>
        Public Function SpatialReferenceFromPrj(ByVal sWkt As String) As ISpatialReference
            Return SpatialReferenceBase.FromWkt(sWkt)
        End Function

        ''' <summary>The WKT (.prj text) of a spatial reference; "" for Nothing or an unknown system.</summary>
        Public Function PrjOf(ByVal pSR As ISpatialReference) As String
            If pSR Is Nothing Then Return ""
            Return DirectCast(pSR, SpatialReferenceBase).Wkt
        End Function

        Private Sub AddCoordinates(ByVal pList As List(Of Vertex), ByVal coords As NG.Coordinate())
            For Each c As NG.Coordinate In coords
                pList.Add(New Vertex(c.X, c.Y))
            Next
        End Sub

        ''' <summary>A ring of the stand-in from an NTS ring, turned clockwise (outer) or anticlockwise (hole).</summary>
        Private Function RingOf(ByVal r As NG.LineString, ByVal bOuter As Boolean) As Ring
            Dim coords As NG.Coordinate() = r.Coordinates
            If NetTopologySuite.Algorithm.Orientation.IsCCW(coords) = bOuter Then Array.Reverse(coords)
            Dim pRing As New Ring()
            AddCoordinates(pRing.Vertices, coords)
            Return pRing
        End Function

        ''' <summary>Closed coordinates of a ring's vertices (the first repeated at the end when missing); Nothing when too few for a ring.</summary>
        Friend Function ClosedCoordinates(ByVal pList As List(Of Vertex)) As NG.Coordinate()
            Dim coords As New List(Of NG.Coordinate)
            For Each v As Vertex In pList
                coords.Add(New NG.Coordinate(v.X, v.Y))
            Next
            If coords.Count = 0 Then Return Nothing
            If Not coords(0).Equals2D(coords(coords.Count - 1)) Then coords.Add(coords(0).Copy())
            If coords.Count < 4 Then Return Nothing
            Return coords.ToArray()
        End Function

        ''' <summary>An NTS polygon from rings: clockwise rings are outer rings, an anticlockwise ring is a hole of the outer ring holding it (or an outer ring when none does).</summary>
        Friend Function PolygonOf(ByVal pRings As IEnumerable(Of List(Of Vertex))) As NG.Geometry
            Dim shells As New List(Of NG.LinearRing)
            Dim holes As New List(Of NG.LinearRing)
            For Each vs As List(Of Vertex) In pRings
                Dim coords As NG.Coordinate() = ClosedCoordinates(vs)
                If coords Is Nothing Then Continue For
                Dim r As NG.LinearRing = Factory.CreateLinearRing(coords)
                If NetTopologySuite.Algorithm.Orientation.IsCCW(coords) Then holes.Add(r) Else shells.Add(r)
            Next
            Dim shellHoles As New List(Of List(Of NG.LinearRing))
            For Each s As NG.LinearRing In shells
                shellHoles.Add(New List(Of NG.LinearRing))
            Next
            For Each h As NG.LinearRing In holes
                Dim bPlaced As Boolean = False
                For i As Integer = 0 To shells.Count - 1
                    If Factory.CreatePolygon(shells(i)).Contains(h) Then
                        shellHoles(i).Add(h)
                        bPlaced = True
                        Exit For
                    End If
                Next
                If Not bPlaced Then
                    shells.Add(h)
                    shellHoles.Add(New List(Of NG.LinearRing))
                End If
            Next
            Dim polys As New List(Of NG.Polygon)
            If shells.Count = 0 Then Return Factory.CreatePolygon()
            For i As Integer = 0 To shells.Count - 1
                polys.Add(Factory.CreatePolygon(shells(i), shellHoles(i).ToArray()))
            Next
            If polys.Count = 1 Then Return polys(0)
            Return Factory.CreateMultiPolygon(polys.ToArray())
        End Function

        ''' <summary>An NTS line from vertices (a single vertex is doubled so the line is valid).</summary>
        Friend Function LineOf(ByVal pList As List(Of Vertex)) As NG.LineString
            Dim coords As New List(Of NG.Coordinate)
            For Each v As Vertex In pList
                coords.Add(New NG.Coordinate(v.X, v.Y))
            Next
            If coords.Count = 1 Then coords.Add(coords(0).Copy())
            Return Factory.CreateLineString(coords.ToArray())
        End Function

        Friend Function NewPoint(ByVal x As Double, ByVal y As Double, ByVal pSR As ISpatialReference) As Point
            Dim pPoint As New Point()
            pPoint.PutCoords(x, y)
            pPoint.SpatialReference = pSR
            Return pPoint
        End Function

        Friend Function NewEnvelope(ByVal e As NG.Envelope, ByVal pSR As ISpatialReference) As Envelope
            Dim pEnv As New Envelope()
            If Not e.IsNull Then pEnv.PutCoords(e.MinX, e.MinY, e.MaxX, e.MaxY)
            pEnv.SpatialReference = pSR
            Return pEnv
        End Function

    End Module

End Namespace
