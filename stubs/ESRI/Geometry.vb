' Stand-in for ArcObjects (ESRI.ArcGIS.Geometry): only the types and members the parts use.

Namespace ESRI.ArcGIS.Geometry

    Public Class EnvelopeClass
    End Class

    Public Class Point
    End Class

    Public Class Polygon
    End Class

    Public Class Polyline
    End Class

    Public Class SpatialReferenceEnvironment
    End Class

    Public Class UnknownCoordinateSystem
    End Class

    Public Enum esriGeometryHitPartType
        esriGeometryPartBoundary = 0
        esriGeometryPartEndpoint = 1
        esriGeometryPartNone = 2
        esriGeometryPartVertex = 3
    End Enum

    Public Enum esriGeometryType
        esriGeometryAny = 0
        esriGeometryLine = 1
        esriGeometryPoint = 2
        esriGeometryPolygon = 3
        esriGeometryPolyline = 4
    End Enum

    Public Enum esriShapeType
        esriShapePolygon = 0
    End Enum

    Public Enum esriSRGeoCSType
        esriSRGeoCS_WGS1984 = 0
    End Enum

    Public Interface IAngularUnit
        ReadOnly Property ConversionFactor() As Object
    End Interface

    Public Interface IEnvelope
        Property XMax() As Object
        Property XMin() As Object
        Property YMax() As Object
        Property YMin() As Object
    End Interface

    Public Interface IGeographicCoordinateSystem
        ReadOnly Property CoordinateUnit() As Object
    End Interface

    Public Interface IGeometry
        ReadOnly Property GeometryType() As Object
    End Interface

    Public Interface ILinearUnit
        ReadOnly Property ConversionFactor() As Object
        ReadOnly Property MetersPerUnit() As Object
    End Interface

    Public Interface IPoint
        Function Compare(Optional ByVal p1 As Object = Nothing) As Object
        Sub PutCoords(Optional ByVal p1 As Object = Nothing, Optional ByVal p2 As Object = Nothing)
        Property X() As Object
        Property Y() As Object
    End Interface

    Public Interface IPointCollection
        Sub AddPoint(Optional ByVal p1 As Object = Nothing)
        Sub RemovePoints(Optional ByVal p1 As Object = Nothing, Optional ByVal p2 As Object = Nothing)
    End Interface

    Public Interface IPolygon
    End Interface

    Public Interface IPolyline
    End Interface

    Public Interface IProjectedCoordinateSystem
        ReadOnly Property CoordinateUnit() As Object
    End Interface

    Public Interface IProjectedCoordinateSystem2
        ReadOnly Property CoordinateUnit() As Object
    End Interface

    Public Interface ISpatialReference
        ReadOnly Property Name() As Object
        Sub SetDomain(Optional ByVal p1 As Object = Nothing, Optional ByVal p2 As Object = Nothing, Optional ByVal p3 As Object = Nothing, Optional ByVal p4 As Object = Nothing)
        Sub SetFalseOriginAndUnits(Optional ByVal p1 As Object = Nothing, Optional ByVal p2 As Object = Nothing, Optional ByVal p3 As Object = Nothing)
        ReadOnly Property ZCoordinateUnit() As Object
    End Interface

    Public Interface ISpatialReference2
    End Interface

    Public Interface ISpatialReferenceFactory2
        Function CreateGeographicCoordinateSystem(Optional ByVal p1 As Object = Nothing) As Object
    End Interface

    Public Interface ISpatialReferenceInfo
    End Interface

    Public Interface ITopologicalOperator
        Function Buffer(Optional ByVal p1 As Object = Nothing) As Object
        Sub Simplify()
    End Interface

    Public Interface IUnknownCoordinateSystem
    End Interface

End Namespace
