' Stand-in for ESRI ArcObjects (ESRI.ArcGIS.Geometry): the types and members that the add-in calls, not ArcObjects itself.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing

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

    Public Enum esriSegmentExtension
        esriNoExtension = 0
    End Enum

    Public Interface ISpatialReference
    End Interface

    Public Interface ISpatialReference2
    End Interface

    Public Interface IGeoTransformation
    End Interface

    Public Interface IUnknownCoordinateSystem
    End Interface

    Public Interface IPrimeMeridian
        ReadOnly Property Longitude As Double
    End Interface

    Public Interface IAngularUnit
        ReadOnly Property FactoryCode As Integer
    End Interface

    Public Interface IGeographicCoordinateSystem2
        ReadOnly Property FactoryCode As Integer
        ReadOnly Property PrimeMeridian As IPrimeMeridian
        ReadOnly Property CoordinateUnit As IAngularUnit
    End Interface

    Public Interface IProjection
        ReadOnly Property FactoryCode As Integer
    End Interface

    Public Interface IProjectedCoordinateSystem
        ReadOnly Property Projection As IProjection
        ReadOnly Property CentralMeridian(inDegrees As Boolean) As Double
        ReadOnly Property FalseEasting As Double
        ReadOnly Property FalseNorthing As Double
    End Interface

    Public Interface IGeometry
        ReadOnly Property GeometryType As esriGeometryType
        ReadOnly Property IsEmpty As Boolean
    End Interface

    Public Interface IPoint
        ReadOnly Property X As Double
        ReadOnly Property Y As Double
        ReadOnly Property Z As Double
        Sub PutCoords(X As Double, Y As Double)
        WriteOnly Property SpatialReference As ISpatialReference
        Sub Project(newReferenceSystem As ISpatialReference)
    End Interface

    Public Interface IEnvelope
        ReadOnly Property LowerLeft As IPoint
        ReadOnly Property Width As Double
        ReadOnly Property Height As Double
    End Interface

    Public Interface ISegment
        ReadOnly Property IsEmpty As Boolean
        ReadOnly Property FromPoint As IPoint
        ReadOnly Property ToPoint As IPoint
    End Interface

    Public Interface IPolyline
        ReadOnly Property IsEmpty As Boolean
        ReadOnly Property Length As Double
        WriteOnly Property FromPoint As IPoint
        WriteOnly Property ToPoint As IPoint
        WriteOnly Property SpatialReference As ISpatialReference
        Sub QueryPoint(extension As esriSegmentExtension, DistanceAlongCurve As Double, asRatio As Boolean, outPoint As IPoint)
    End Interface

    Public Interface IRing
    End Interface

    Public Interface IGeometryBag
    End Interface

    Public Interface IPolygon
        ReadOnly Property IsEmpty As Boolean
    End Interface

    Public Interface IPolygon4
        ReadOnly Property IsEmpty As Boolean
        ReadOnly Property Envelope As IEnvelope
        ReadOnly Property ExteriorRingCount As Integer
        ReadOnly Property ExteriorRingBag As IGeometryBag
        ReadOnly Property InteriorRingCount(exteriorRing As IRing) As Integer
        ReadOnly Property InteriorRingBag(exteriorRing As IRing) As IGeometryBag
    End Interface

    Public Interface IMultipoint
        ReadOnly Property IsEmpty As Boolean
    End Interface

    Public Interface IPointCollection
        ReadOnly Property PointCount As Integer
        ReadOnly Property Point(i As Integer) As IPoint
        Sub AddPoint(inPoint As IPoint, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing)
        Sub AddPointCollection(newPoints As IPointCollection)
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
    End Interface

    Public Interface IRelationalOperator
        Function Contains(other As IGeometry) As Boolean
    End Interface

    Public Interface IProximityOperator
        Function ReturnDistance(other As IGeometry) As Double
    End Interface

    Partial Public Class Point
        Implements Global.ESRI.ArcGIS.Geometry.IPoint, Global.ESRI.ArcGIS.Geometry.IGeometry, Global.ESRI.ArcGIS.Geometry.IZAware, Global.ESRI.ArcGIS.Geometry.IMAware, Global.ESRI.ArcGIS.Geometry.IProximityOperator, Global.ESRI.ArcGIS.esriSystem.IClone

        Public ReadOnly Property X As Double Implements Global.ESRI.ArcGIS.Geometry.IPoint.X
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public ReadOnly Property Y As Double Implements Global.ESRI.ArcGIS.Geometry.IPoint.Y
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public ReadOnly Property Z As Double Implements Global.ESRI.ArcGIS.Geometry.IPoint.Z
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public Sub PutCoords(X As Double, Y As Double) Implements Global.ESRI.ArcGIS.Geometry.IPoint.PutCoords
            Throw New NotImplementedException()
        End Sub

        Public WriteOnly Property SpatialReference As ISpatialReference Implements Global.ESRI.ArcGIS.Geometry.IPoint.SpatialReference
            Set(value As ISpatialReference)
                Throw New NotImplementedException()
            End Set
        End Property

        Public Sub Project(newReferenceSystem As ISpatialReference) Implements Global.ESRI.ArcGIS.Geometry.IPoint.Project
            Throw New NotImplementedException()
        End Sub

        Public ReadOnly Property GeometryType As esriGeometryType Implements Global.ESRI.ArcGIS.Geometry.IGeometry.GeometryType
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public ReadOnly Property IsEmpty As Boolean Implements Global.ESRI.ArcGIS.Geometry.IGeometry.IsEmpty
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public Property ZAware As Boolean Implements Global.ESRI.ArcGIS.Geometry.IZAware.ZAware
            Get
                Throw New NotImplementedException()
            End Get
            Set(value As Boolean)
                Throw New NotImplementedException()
            End Set
        End Property

        Public Property MAware As Boolean Implements Global.ESRI.ArcGIS.Geometry.IMAware.MAware
            Get
                Throw New NotImplementedException()
            End Get
            Set(value As Boolean)
                Throw New NotImplementedException()
            End Set
        End Property

        Public Function ReturnDistance(other As IGeometry) As Double Implements Global.ESRI.ArcGIS.Geometry.IProximityOperator.ReturnDistance
            Throw New NotImplementedException()
        End Function

        Public Function Clone() As IClone Implements Global.ESRI.ArcGIS.esriSystem.IClone.Clone
            Throw New NotImplementedException()
        End Function

    End Class

    Public Class PointClass
        Inherits Point
    End Class

    Partial Public Class Multipoint
        Implements Global.ESRI.ArcGIS.Geometry.IPointCollection, Global.ESRI.ArcGIS.Geometry.IMultipoint, Global.ESRI.ArcGIS.Geometry.IGeometry, Global.ESRI.ArcGIS.Geometry.IZAware, Global.ESRI.ArcGIS.Geometry.IMAware, Global.ESRI.ArcGIS.Geometry.IProximityOperator, Global.ESRI.ArcGIS.esriSystem.IClone

        Public ReadOnly Property PointCount As Integer Implements Global.ESRI.ArcGIS.Geometry.IPointCollection.PointCount
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public ReadOnly Property Point(i As Integer) As IPoint Implements Global.ESRI.ArcGIS.Geometry.IPointCollection.Point
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public Sub AddPoint(inPoint As IPoint, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing) Implements Global.ESRI.ArcGIS.Geometry.IPointCollection.AddPoint
            Throw New NotImplementedException()
        End Sub

        Public Sub AddPointCollection(newPoints As IPointCollection) Implements Global.ESRI.ArcGIS.Geometry.IPointCollection.AddPointCollection
            Throw New NotImplementedException()
        End Sub

        Public ReadOnly Property IsEmpty As Boolean Implements Global.ESRI.ArcGIS.Geometry.IMultipoint.IsEmpty, Global.ESRI.ArcGIS.Geometry.IGeometry.IsEmpty
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public ReadOnly Property GeometryType As esriGeometryType Implements Global.ESRI.ArcGIS.Geometry.IGeometry.GeometryType
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public Property ZAware As Boolean Implements Global.ESRI.ArcGIS.Geometry.IZAware.ZAware
            Get
                Throw New NotImplementedException()
            End Get
            Set(value As Boolean)
                Throw New NotImplementedException()
            End Set
        End Property

        Public Property MAware As Boolean Implements Global.ESRI.ArcGIS.Geometry.IMAware.MAware
            Get
                Throw New NotImplementedException()
            End Get
            Set(value As Boolean)
                Throw New NotImplementedException()
            End Set
        End Property

        Public Function ReturnDistance(other As IGeometry) As Double Implements Global.ESRI.ArcGIS.Geometry.IProximityOperator.ReturnDistance
            Throw New NotImplementedException()
        End Function

        Public Function Clone() As IClone Implements Global.ESRI.ArcGIS.esriSystem.IClone.Clone
            Throw New NotImplementedException()
        End Function

    End Class

    Public Class MultipointClass
        Inherits Multipoint
    End Class

    Partial Public Class Polyline
        Implements Global.ESRI.ArcGIS.Geometry.IPolyline, Global.ESRI.ArcGIS.Geometry.IPointCollection, Global.ESRI.ArcGIS.Geometry.ISegmentCollection, Global.ESRI.ArcGIS.Geometry.IGeometryCollection, Global.ESRI.ArcGIS.Geometry.IGeometry, Global.ESRI.ArcGIS.Geometry.IZAware, Global.ESRI.ArcGIS.Geometry.IMAware, Global.ESRI.ArcGIS.Geometry.IProximityOperator, Global.ESRI.ArcGIS.esriSystem.IClone

        Public ReadOnly Property IsEmpty As Boolean Implements Global.ESRI.ArcGIS.Geometry.IPolyline.IsEmpty, Global.ESRI.ArcGIS.Geometry.IGeometry.IsEmpty
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public ReadOnly Property Length As Double Implements Global.ESRI.ArcGIS.Geometry.IPolyline.Length
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public WriteOnly Property FromPoint As IPoint Implements Global.ESRI.ArcGIS.Geometry.IPolyline.FromPoint
            Set(value As IPoint)
                Throw New NotImplementedException()
            End Set
        End Property

        Public WriteOnly Property ToPoint As IPoint Implements Global.ESRI.ArcGIS.Geometry.IPolyline.ToPoint
            Set(value As IPoint)
                Throw New NotImplementedException()
            End Set
        End Property

        Public WriteOnly Property SpatialReference As ISpatialReference Implements Global.ESRI.ArcGIS.Geometry.IPolyline.SpatialReference
            Set(value As ISpatialReference)
                Throw New NotImplementedException()
            End Set
        End Property

        Public Sub QueryPoint(extension As esriSegmentExtension, DistanceAlongCurve As Double, asRatio As Boolean, outPoint As IPoint) Implements Global.ESRI.ArcGIS.Geometry.IPolyline.QueryPoint
            Throw New NotImplementedException()
        End Sub

        Public ReadOnly Property PointCount As Integer Implements Global.ESRI.ArcGIS.Geometry.IPointCollection.PointCount
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public ReadOnly Property Point(i As Integer) As IPoint Implements Global.ESRI.ArcGIS.Geometry.IPointCollection.Point
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public Sub AddPoint(inPoint As IPoint, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing) Implements Global.ESRI.ArcGIS.Geometry.IPointCollection.AddPoint
            Throw New NotImplementedException()
        End Sub

        Public Sub AddPointCollection(newPoints As IPointCollection) Implements Global.ESRI.ArcGIS.Geometry.IPointCollection.AddPointCollection
            Throw New NotImplementedException()
        End Sub

        Public ReadOnly Property SegmentCount As Integer Implements Global.ESRI.ArcGIS.Geometry.ISegmentCollection.SegmentCount
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public ReadOnly Property Segment(i As Integer) As ISegment Implements Global.ESRI.ArcGIS.Geometry.ISegmentCollection.Segment
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public Sub AddSegment(inSegment As ISegment, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing) Implements Global.ESRI.ArcGIS.Geometry.ISegmentCollection.AddSegment
            Throw New NotImplementedException()
        End Sub

        Public ReadOnly Property GeometryCount As Integer Implements Global.ESRI.ArcGIS.Geometry.IGeometryCollection.GeometryCount
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public ReadOnly Property Geometry(index As Integer) As IGeometry Implements Global.ESRI.ArcGIS.Geometry.IGeometryCollection.Geometry
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public Sub AddGeometry(inGeometry As IGeometry, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing) Implements Global.ESRI.ArcGIS.Geometry.IGeometryCollection.AddGeometry
            Throw New NotImplementedException()
        End Sub

        Public ReadOnly Property GeometryType As esriGeometryType Implements Global.ESRI.ArcGIS.Geometry.IGeometry.GeometryType
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public Property ZAware As Boolean Implements Global.ESRI.ArcGIS.Geometry.IZAware.ZAware
            Get
                Throw New NotImplementedException()
            End Get
            Set(value As Boolean)
                Throw New NotImplementedException()
            End Set
        End Property

        Public Property MAware As Boolean Implements Global.ESRI.ArcGIS.Geometry.IMAware.MAware
            Get
                Throw New NotImplementedException()
            End Get
            Set(value As Boolean)
                Throw New NotImplementedException()
            End Set
        End Property

        Public Function ReturnDistance(other As IGeometry) As Double Implements Global.ESRI.ArcGIS.Geometry.IProximityOperator.ReturnDistance
            Throw New NotImplementedException()
        End Function

        Public Function Clone() As IClone Implements Global.ESRI.ArcGIS.esriSystem.IClone.Clone
            Throw New NotImplementedException()
        End Function

    End Class

    Public Class PolylineClass
        Inherits Polyline
    End Class

    Partial Public Class Polygon
        Implements Global.ESRI.ArcGIS.Geometry.IPolygon, Global.ESRI.ArcGIS.Geometry.IPolygon4, Global.ESRI.ArcGIS.Geometry.IPointCollection, Global.ESRI.ArcGIS.Geometry.ISegmentCollection, Global.ESRI.ArcGIS.Geometry.IGeometryCollection, Global.ESRI.ArcGIS.Geometry.IGeometry, Global.ESRI.ArcGIS.Geometry.IArea, Global.ESRI.ArcGIS.Geometry.IRelationalOperator, Global.ESRI.ArcGIS.Geometry.IZAware, Global.ESRI.ArcGIS.Geometry.IMAware, Global.ESRI.ArcGIS.Geometry.IProximityOperator, Global.ESRI.ArcGIS.esriSystem.IClone

        Public ReadOnly Property IsEmpty As Boolean Implements Global.ESRI.ArcGIS.Geometry.IPolygon.IsEmpty, Global.ESRI.ArcGIS.Geometry.IPolygon4.IsEmpty, Global.ESRI.ArcGIS.Geometry.IGeometry.IsEmpty
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public ReadOnly Property Envelope As IEnvelope Implements Global.ESRI.ArcGIS.Geometry.IPolygon4.Envelope
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public ReadOnly Property ExteriorRingCount As Integer Implements Global.ESRI.ArcGIS.Geometry.IPolygon4.ExteriorRingCount
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public ReadOnly Property ExteriorRingBag As IGeometryBag Implements Global.ESRI.ArcGIS.Geometry.IPolygon4.ExteriorRingBag
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public ReadOnly Property InteriorRingCount(exteriorRing As IRing) As Integer Implements Global.ESRI.ArcGIS.Geometry.IPolygon4.InteriorRingCount
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public ReadOnly Property InteriorRingBag(exteriorRing As IRing) As IGeometryBag Implements Global.ESRI.ArcGIS.Geometry.IPolygon4.InteriorRingBag
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public ReadOnly Property PointCount As Integer Implements Global.ESRI.ArcGIS.Geometry.IPointCollection.PointCount
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public ReadOnly Property Point(i As Integer) As IPoint Implements Global.ESRI.ArcGIS.Geometry.IPointCollection.Point
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public Sub AddPoint(inPoint As IPoint, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing) Implements Global.ESRI.ArcGIS.Geometry.IPointCollection.AddPoint
            Throw New NotImplementedException()
        End Sub

        Public Sub AddPointCollection(newPoints As IPointCollection) Implements Global.ESRI.ArcGIS.Geometry.IPointCollection.AddPointCollection
            Throw New NotImplementedException()
        End Sub

        Public ReadOnly Property SegmentCount As Integer Implements Global.ESRI.ArcGIS.Geometry.ISegmentCollection.SegmentCount
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public ReadOnly Property Segment(i As Integer) As ISegment Implements Global.ESRI.ArcGIS.Geometry.ISegmentCollection.Segment
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public Sub AddSegment(inSegment As ISegment, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing) Implements Global.ESRI.ArcGIS.Geometry.ISegmentCollection.AddSegment
            Throw New NotImplementedException()
        End Sub

        Public ReadOnly Property GeometryCount As Integer Implements Global.ESRI.ArcGIS.Geometry.IGeometryCollection.GeometryCount
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public ReadOnly Property Geometry(index As Integer) As IGeometry Implements Global.ESRI.ArcGIS.Geometry.IGeometryCollection.Geometry
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public Sub AddGeometry(inGeometry As IGeometry, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing) Implements Global.ESRI.ArcGIS.Geometry.IGeometryCollection.AddGeometry
            Throw New NotImplementedException()
        End Sub

        Public ReadOnly Property GeometryType As esriGeometryType Implements Global.ESRI.ArcGIS.Geometry.IGeometry.GeometryType
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public ReadOnly Property Area As Double Implements Global.ESRI.ArcGIS.Geometry.IArea.Area
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public Function Contains(other As IGeometry) As Boolean Implements Global.ESRI.ArcGIS.Geometry.IRelationalOperator.Contains
            Throw New NotImplementedException()
        End Function

        Public Property ZAware As Boolean Implements Global.ESRI.ArcGIS.Geometry.IZAware.ZAware
            Get
                Throw New NotImplementedException()
            End Get
            Set(value As Boolean)
                Throw New NotImplementedException()
            End Set
        End Property

        Public Property MAware As Boolean Implements Global.ESRI.ArcGIS.Geometry.IMAware.MAware
            Get
                Throw New NotImplementedException()
            End Get
            Set(value As Boolean)
                Throw New NotImplementedException()
            End Set
        End Property

        Public Function ReturnDistance(other As IGeometry) As Double Implements Global.ESRI.ArcGIS.Geometry.IProximityOperator.ReturnDistance
            Throw New NotImplementedException()
        End Function

        Public Function Clone() As IClone Implements Global.ESRI.ArcGIS.esriSystem.IClone.Clone
            Throw New NotImplementedException()
        End Function

    End Class

    Public Class PolygonClass
        Inherits Polygon
    End Class

    Partial Public Class GeometryBag
        Implements Global.ESRI.ArcGIS.Geometry.IGeometryBag, Global.ESRI.ArcGIS.Geometry.IGeometryCollection, Global.ESRI.ArcGIS.Geometry.IGeometry

        Public ReadOnly Property GeometryCount As Integer Implements Global.ESRI.ArcGIS.Geometry.IGeometryCollection.GeometryCount
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public ReadOnly Property Geometry(index As Integer) As IGeometry Implements Global.ESRI.ArcGIS.Geometry.IGeometryCollection.Geometry
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public Sub AddGeometry(inGeometry As IGeometry, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing) Implements Global.ESRI.ArcGIS.Geometry.IGeometryCollection.AddGeometry
            Throw New NotImplementedException()
        End Sub

        Public ReadOnly Property GeometryType As esriGeometryType Implements Global.ESRI.ArcGIS.Geometry.IGeometry.GeometryType
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public ReadOnly Property IsEmpty As Boolean Implements Global.ESRI.ArcGIS.Geometry.IGeometry.IsEmpty
            Get
                Throw New NotImplementedException()
            End Get
        End Property

    End Class

    Public Class GeometryBagClass
        Inherits GeometryBag
    End Class

End Namespace
