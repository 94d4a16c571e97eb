' Stand-in for ESRI ArcObjects (ESRI.ArcGIS.Geometry): the types and members that the add-in calls, not ArcObjects itself.
' Interfaces inherit as in the COM type library (the .NET interop flattens them); the classes hand the work on to NetTopologySuite.

Namespace ESRI.ArcGIS.Geometry

    Public Enum esriGeometryType
        esriGeometryNull = 0
        esriGeometryPoint = 1
        esriGeometryMultipoint = 2
        esriGeometryPolyline = 3
        esriGeometryPolygon = 4
        esriGeometryEnvelope = 5
        esriGeometryPath = 6
        esriGeometryAny = 7
        esriGeometryMultiPatch = 9
        esriGeometryRing = 11
        esriGeometryLine = 13
        esriGeometryCircularArc = 14
        esriGeometryBezier3Curve = 15
        esriGeometryEllipticArc = 16
        esriGeometryBag = 17
        esriGeometryTriangleStrip = 18
        esriGeometryTriangleFan = 19
        esriGeometryRay = 20
        esriGeometrySphere = 21
        esriGeometryTriangles = 22
    End Enum

    ''' <summary>
    ''' Only esriNoExtension is defined in this stub, whereas ArcObjects also has members for
    ''' extending the segment tangentially or along the embedded curve at its from end, its to end
    ''' or both.
    ''' </summary>
    Public Enum esriSegmentExtension
        esriNoExtension = 0
    End Enum

    Public Enum esriGeometryDimension
        esriGeometryNoDimension = -1
        esriGeometry0Dimension = 1
        esriGeometry1Dimension = 2
        esriGeometry2Dimension = 4
        esriGeometry25Dimension = 5
        esriGeometry3Dimension = 6
    End Enum

    Public Interface ISpatialReference
        ReadOnly Property Name As String
        ReadOnly Property FactoryCode As Integer
    End Interface

    Public Interface ISpatialReference2
        Inherits ISpatialReference
    End Interface

    Public Interface IGeoTransformation
    End Interface

    Public Interface IUnknownCoordinateSystem
        Inherits ISpatialReference
    End Interface

    Public Interface IPrimeMeridian
        ReadOnly Property Longitude As Double
    End Interface

    Public Interface IAngularUnit
        ReadOnly Property FactoryCode As Integer
    End Interface

    Public Interface IGeographicCoordinateSystem2
        Inherits ISpatialReference
        ReadOnly Property PrimeMeridian As IPrimeMeridian
        ReadOnly Property CoordinateUnit As IAngularUnit
    End Interface

    Public Interface IProjection
        ReadOnly Property FactoryCode As Integer
    End Interface

    Public Interface IProjectedCoordinateSystem
        Inherits ISpatialReference
        ReadOnly Property Projection As IProjection
        ReadOnly Property CentralMeridian(inDegrees As Boolean) As Double
        ReadOnly Property FalseEasting As Double
        ReadOnly Property FalseNorthing As Double
    End Interface

    Public Interface IGeometry
        ReadOnly Property GeometryType As esriGeometryType
        ReadOnly Property IsEmpty As Boolean
        Property SpatialReference As ISpatialReference
        ReadOnly Property Envelope As IEnvelope
        Sub SetEmpty()
        Sub Project(newReferenceSystem As ISpatialReference)
    End Interface

    Public Interface IPoint
        Inherits IGeometry
        Property X As Double
        Property Y As Double
        Property Z As Double
        Property M As Double
        Sub PutCoords(X As Double, Y As Double)
    End Interface

    Public Interface IEnvelope
        Inherits IGeometry
        Property XMin As Double
        Property YMin As Double
        Property XMax As Double
        Property YMax As Double
        ReadOnly Property Width As Double
        ReadOnly Property Height As Double
        ReadOnly Property LowerLeft As IPoint
    End Interface

    Public Interface ICurve
        Inherits IGeometry
        ReadOnly Property Length As Double
        Property FromPoint As IPoint
        Property ToPoint As IPoint
        ReadOnly Property IsClosed As Boolean
        Sub QueryPoint(extension As esriSegmentExtension, DistanceAlongCurve As Double, asRatio As Boolean, outPoint As IPoint)
        Sub QueryPointAndDistance(extension As esriSegmentExtension, inPoint As IPoint, asRatio As Boolean, outPoint As IPoint, ByRef DistanceAlongCurve As Double, ByRef distanceFromCurve As Double, ByRef bRightSide As Boolean)
        Sub ReverseOrientation()
    End Interface

    Public Interface ISegment
        Inherits ICurve
    End Interface

    Public Interface IPath
        Inherits ICurve
    End Interface

    Public Interface IPolyline
        Inherits ICurve
    End Interface

    Public Interface IRing
        Inherits ICurve
    End Interface

    Public Interface IGeometryBag
        Inherits IGeometry
    End Interface

    ''' <summary>
    ''' In this stub IPolygon inherits only IGeometry. In ArcObjects it inherits IPolycurve and
    ''' therefore ICurve, so code written against the real interface can read Length, FromPoint,
    ''' ToPoint and IsClosed straight from an IPolygon; here those members are not reachable through
    ''' IPolygon.
    ''' </summary>
    Public Interface IPolygon
        Inherits IGeometry
        ReadOnly Property ExteriorRingCount As Integer
        Sub Close()
    End Interface

    Public Interface IPolygon4
        Inherits IPolygon
        ReadOnly Property ExteriorRingBag As IGeometryBag
        ReadOnly Property InteriorRingCount(exteriorRing As IRing) As Integer
        ReadOnly Property InteriorRingBag(exteriorRing As IRing) As IGeometryBag
    End Interface

    Public Interface IMultipoint
        Inherits IGeometry
    End Interface

    Public Interface IPointCollection
        ReadOnly Property PointCount As Integer
        ReadOnly Property Point(i As Integer) As IPoint
        Sub AddPoint(inPoint As IPoint, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing)
        Sub AddPointCollection(newPoints As IPointCollection)
        Sub UpdatePoint(i As Integer, p As IPoint)
    End Interface

    Public Interface IGeometryCollection
        ReadOnly Property GeometryCount As Integer
        ReadOnly Property Geometry(index As Integer) As IGeometry
        Sub AddGeometry(inGeometry As IGeometry, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing)
    End Interface

    Public Interface ISegmentCollection
        ReadOnly Property SegmentCount As Integer
        ReadOnly Property Segment(i As Integer) As ISegment
        Sub AddSegment(inSegment As ISegment, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing)
    End Interface

    Public Interface IZAware
        Property ZAware As Boolean
    End Interface

    Public Interface IMAware
        Property MAware As Boolean
    End Interface

    Public Interface IArea
        ReadOnly Property Area As Double
        ReadOnly Property Centroid As IPoint
        ReadOnly Property LabelPoint As IPoint
    End Interface

    Public Interface IRelationalOperator
        Function Contains(other As IGeometry) As Boolean
        Function Within(other As IGeometry) As Boolean
        Function Touches(other As IGeometry) As Boolean
        Function Crosses(other As IGeometry) As Boolean
        Function Overlaps(other As IGeometry) As Boolean
        Function Disjoint(other As IGeometry) As Boolean
    End Interface

    Public Interface IProximityOperator
        Function ReturnDistance(other As IGeometry) As Double
        Function ReturnNearestPoint(p As IPoint, extension As esriSegmentExtension) As IPoint
    End Interface

    Public Interface ITopologicalOperator
        ReadOnly Property IsSimple As Boolean
        Sub Simplify()
        Function ConvexHull() As IGeometry
        Function Buffer(distance As Double) As IGeometry
        Function Union(other As IGeometry) As IGeometry
        Function Intersect(other As IGeometry, resultDimension As esriGeometryDimension) As IGeometry
        Function Difference(other As IGeometry) As IGeometry
        ReadOnly Property Boundary As IGeometry
    End Interface

End Namespace
