' Stand-in for ArcObjects (ESRI.ArcGIS.Geometry): the enums and interfaces of geometries and spatial
' references the parts use. The classes are in GeometryClasses.vb and GeometrySpatialReference.vb;
' GeometryConvert.vb turns them into NetTopologySuite geometries and .prj text and back.

Namespace ESRI.ArcGIS.Geometry

    Public Enum esriSegmentExtension
        esriNoExtension = 0
        esriExtendTangents = 3
        esriExtendAtFrom = 5
    End Enum

    Public Enum esriGeometryHitPartType
        esriGeometryPartNone = 0
        esriGeometryPartVertex = 1
        esriGeometryPartBoundary = 4
        esriGeometryPartEndpoint = 16
    End Enum

    ''' <summary>
    ''' Only the values matching ArcObjects are kept. The library's other geometry types, such as
    ''' esriGeometryMultiPatch 9 and esriGeometryCircularArc 14, are absent.
    ''' </summary>
    Public Enum esriGeometryType
        esriGeometryNull = 0
        esriGeometryPoint = 1
        esriGeometryMultipoint = 2
        esriGeometryPolyline = 3
        esriGeometryPolygon = 4
        esriGeometryEnvelope = 5
        esriGeometryPath = 6
        esriGeometryAny = 7
        esriGeometryRing = 11
        esriGeometryLine = 13
        esriGeometryBag = 17
    End Enum

    ''' <summary>
    ''' Only polygon and multipoint are defined. ArcObjects also has esriShapeNull 0, esriShapePoint
    ''' 1 and esriShapePolyline 3, which follow the same shapefile shape codes.
    ''' </summary>
    Public Enum esriShapeType
        esriShapePolygon = 5
        esriShapeMultipoint = 8
    End Enum

    ''' <summary>
    ''' The library defines many geographic coordinate system codes; this stub defines only WGS
    ''' 1984.
    ''' </summary>
    Public Enum esriSRGeoCSType
        esriSRGeoCS_WGS1984 = 4326
    End Enum

    ''' <summary>
    ''' ArcObjects' IGeometry also has IsEmpty, SetEmpty, QueryEnvelope, Dimension and
    ''' SnapToSpatialReference, none of which this stub declares. Project, though, sits on IGeometry
    ''' in both.
    ''' </summary>
    Public Interface IGeometry
        ReadOnly Property GeometryType() As esriGeometryType
        ReadOnly Property Envelope() As IEnvelope
        Property SpatialReference() As ISpatialReference
        Sub Project(ByVal newReferenceSystem As ISpatialReference)
    End Interface

    ''' <summary>
    ''' ArcObjects' IPoint also carries Z, M and QueryCoords, which this stub leaves out.
    ''' </summary>
    Public Interface IPoint
        Inherits IGeometry
        Property X() As Double
        Property Y() As Double
        Property ID() As Integer
        Sub PutCoords(ByVal X As Double, ByVal Y As Double)
        Function Compare(ByVal otherPoint As IPoint) As Integer
    End Interface

    Public Interface IEnvelope
        Inherits IGeometry
        Property XMax() As Double
        Property XMin() As Double
        Property YMax() As Double
        Property YMin() As Double
        ReadOnly Property Height() As Double
        ReadOnly Property Width() As Double
        Sub Expand(ByVal dx As Double, ByVal dy As Double, ByVal asRatio As Boolean)
        Sub PutCoords(ByVal dXMin As Double, ByVal dYMin As Double, ByVal dXMax As Double, ByVal dYMax As Double)
    End Interface

    Public Interface IPointCollection
        Sub AddPoint(ByVal inPoint As IPoint, Optional ByVal before As Object = Nothing, Optional ByVal after As Object = Nothing)
        Sub RemovePoints(ByVal index As Integer, ByVal count As Integer)
        ReadOnly Property EnumVertices() As IEnumVertex
        ReadOnly Property Point(ByVal index As Integer) As IPoint
        ReadOnly Property PointCount() As Integer
    End Interface

    Public Interface IGeometryCollection
        Sub AddGeometry(ByVal inGeometry As IGeometry, Optional ByVal before As Object = Nothing, Optional ByVal after As Object = Nothing)
        ReadOnly Property Geometry(ByVal index As Integer) As IGeometry
        ReadOnly Property GeometryCount() As Integer
    End Interface

    Public Interface ISegmentCollection
        Sub AddSegment(ByVal inSegment As ISegment, Optional ByVal before As Object = Nothing, Optional ByVal after As Object = Nothing)
    End Interface

    Public Interface ICurve
        Inherits IGeometry
        ReadOnly Property FromPoint() As IPoint
        ReadOnly Property ToPoint() As IPoint
        ReadOnly Property Length() As Double
        Sub QueryPoint(ByVal extension As esriSegmentExtension, ByVal distanceAlongCurve As Double, ByVal asRatio As Boolean, ByVal outPoint As IPoint)
    End Interface

    Public Interface IPolycurve
        Inherits ICurve
    End Interface

    Public Interface IPolyline
        Inherits IPolycurve
        Sub QueryPointAndDistance(ByVal extension As esriSegmentExtension, ByVal inPoint As IPoint, ByVal asRatio As Boolean, ByVal outPoint As IPoint, ByRef distanceAlongCurve As Double, ByRef distanceFromCurve As Double, ByRef bRightSide As Boolean)
    End Interface

    Public Interface IPolygon
        Inherits IPolycurve
        Sub Close()
    End Interface

    Public Interface IPath
        Inherits ICurve
    End Interface

    Public Interface IRing
        Inherits ICurve
    End Interface

    Public Interface ISegment
        Inherits ICurve
    End Interface

    Public Interface ILine
        Inherits ISegment
        Sub PutCoords(ByVal from As IPoint, ByVal [to] As IPoint)
    End Interface

    Public Interface IMultipoint
        Inherits IGeometry
    End Interface

    Public Interface IGeometryBag
        Inherits IGeometry
    End Interface

    Public Interface IArea
        ReadOnly Property Area() As Double
        ReadOnly Property Centroid() As IPoint
        ReadOnly Property LabelPoint() As IPoint
        Sub QueryLabelPoint(ByVal labelPoint As IPoint)
    End Interface

    Public Interface IEnumGeometry
        Function [Next]() As IGeometry
        Sub Reset()
    End Interface

    Public Interface IEnumSegment
    End Interface

    Public Interface IEnumVertex
        Sub [Next](ByRef outPoint As IPoint, ByRef partIndex As Integer, ByRef vertexIndex As Integer)
        Sub Previous(ByRef outPoint As IPoint, ByRef partIndex As Integer, ByRef vertexIndex As Integer)
        Sub Reset()
        Sub ResetToEnd()
    End Interface

    Public Interface IPointIDAware
        Property PointIDAware() As Boolean
    End Interface

    Public Interface IZAware
        Property ZAware() As Boolean
        Sub DropZs()
    End Interface

    Public Interface ITopologicalOperator
        Function Buffer(ByVal distance As Double) As IGeometry
        Sub Simplify()
        Sub ConstructUnion(ByVal geometries As IEnumGeometry)
        ''' <summary>
        ''' The library's ITopologicalOperator also offers Intersect, Difference, Clip and Cut. This
        ''' stub declares only these five members.
        ''' </summary>
        Function Union(ByVal other As IGeometry) As IGeometry
        ReadOnly Property Boundary() As IGeometry
    End Interface

    Public Interface IRelationalOperator
        ''' <summary>
        ''' ArcObjects' IRelationalOperator also has Within, Crosses, Overlaps, Disjoint, Equals and
        ''' Relation. Here only Contains and Touches exist.
        ''' </summary>
        Function Contains(ByVal other As IGeometry) As Boolean
        Function Touches(ByVal other As IGeometry) As Boolean
    End Interface

    Public Interface ITransform2D
        Sub Move(ByVal dx As Double, ByVal dy As Double)
    End Interface

    ' Spatial references

    Public Interface ISpatialReference
        ReadOnly Property Name() As String
        ReadOnly Property ZCoordinateUnit() As ILinearUnit
        Sub SetDomain(ByVal XMin As Double, ByVal XMax As Double, ByVal YMin As Double, ByVal YMax As Double)
        Sub GetDomain(ByRef XMin As Double, ByRef XMax As Double, ByRef YMin As Double, ByRef YMax As Double)
        Sub SetFalseOriginAndUnits(ByVal falseX As Double, ByVal falseY As Double, ByVal xyUnits As Double)
        Sub GetFalseOriginAndUnits(ByRef falseX As Double, ByRef falseY As Double, ByRef xyUnits As Double)
        Sub GetZDomain(ByRef outZMin As Double, ByRef outZMax As Double)
        Sub GetZFalseOriginAndUnits(ByRef falseZ As Double, ByRef zUnits As Double)
        Sub GetMDomain(ByRef outMMin As Double, ByRef outMMax As Double)
        Sub GetMFalseOriginAndUnits(ByRef falseM As Double, ByRef mUnits As Double)
        Function HasXYPrecision() As Boolean
        Function HasZPrecision() As Boolean
        Function HasMPrecision() As Boolean
    End Interface

    Public Interface ISpatialReference2
        Inherits ISpatialReference
    End Interface

    Public Interface ISpatialReferenceInfo
    End Interface

    Public Interface ILinearUnit
        ReadOnly Property Name() As String
        ReadOnly Property ConversionFactor() As Double
        ReadOnly Property MetersPerUnit() As Double
    End Interface

    Public Interface IAngularUnit
        ReadOnly Property Name() As String
        ReadOnly Property ConversionFactor() As Double
    End Interface

    Public Interface ISpheroid
        ReadOnly Property Name() As String
        ReadOnly Property SemiMajorAxis() As Double
        ReadOnly Property SemiMinorAxis() As Double
        ReadOnly Property Flattening() As Double
    End Interface

    Public Interface IDatum
        ReadOnly Property Name() As String
        ReadOnly Property Spheroid() As ISpheroid
    End Interface

    Public Interface IPrimeMeridian
        ReadOnly Property Name() As String
        ReadOnly Property Longitude() As Double
        ReadOnly Property FactoryCode() As Integer
    End Interface

    Public Interface IProjection
        ReadOnly Property Name() As String
        ReadOnly Property Classification() As String
        ReadOnly Property FactoryCode() As Integer
    End Interface

    Public Interface IParameter
        ReadOnly Property Name() As String
        ReadOnly Property Value() As Double
    End Interface

    Public Interface IGeographicCoordinateSystem
        Inherits ISpatialReference
        ReadOnly Property CoordinateUnit() As IAngularUnit
        ReadOnly Property Datum() As IDatum
        ReadOnly Property PrimeMeridian() As IPrimeMeridian
    End Interface

    Public Interface IProjectedCoordinateSystem
        Inherits ISpatialReference
        ReadOnly Property CoordinateUnit() As ILinearUnit
        ReadOnly Property GeographicCoordinateSystem() As IGeographicCoordinateSystem
    End Interface

    Public Interface IProjectedCoordinateSystem2
        Inherits IProjectedCoordinateSystem
    End Interface

    Public Interface IProjectedCoordinateSystem4GEN
        Inherits IProjectedCoordinateSystem2
        ReadOnly Property FactoryCode() As Integer
        ReadOnly Property FalseEasting() As Double
        ReadOnly Property FalseNorthing() As Double
        ReadOnly Property Projection() As IProjection
        Sub GetParameters(ByRef parameters() As IParameter)
    End Interface

    Public Interface IUnknownCoordinateSystem
        Inherits ISpatialReference
    End Interface

    Public Interface ISpatialReferenceFactory2
        ''' <summary>
        ''' In ArcObjects this method belongs to ISpatialReferenceFactory, which
        ''' ISpatialReferenceFactory2 inherits. Here it is declared directly, and this is the
        ''' interface's only member.
        ''' </summary>
        Function CreateGeographicCoordinateSystem(ByVal gcsType As Integer) As IGeographicCoordinateSystem
    End Interface

End Namespace
