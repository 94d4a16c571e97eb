' Stand-in for ESRI ArcObjects (ESRI.ArcGIS.Geometry): the geometry classes, not ArcObjects itself. Planar work is
' handed on to NetTopologySuite; vertices keep Z and M (NaN = none).
Imports ESRI.ArcGIS.esriSystem
Imports Nts = NetTopologySuite.Geometries

Namespace ESRI.ArcGIS.Geometry

    ''' <summary>What every stand-in geometry shares: awareness flags, spatial reference, deep copy and the operators.</summary>
    Public MustInherit Class GeometryBase
        Implements IGeometry, IZAware, IMAware, IClone, IRelationalOperator, IProximityOperator, ITopologicalOperator

        Public MustOverride ReadOnly Property GeometryType As esriGeometryType Implements IGeometry.GeometryType
        Public MustOverride ReadOnly Property IsEmpty As Boolean Implements IGeometry.IsEmpty
        Public MustOverride Sub SetEmpty() Implements IGeometry.SetEmpty

        ''' <summary>The coordinate system; Nothing when none was given.</summary>
        Public Property SpatialReference As ISpatialReference Implements IGeometry.SpatialReference

        ''' <summary>Whether the geometry carries Z values.</summary>
        Public Property ZAware As Boolean Implements IZAware.ZAware

        ''' <summary>Whether the geometry carries M values.</summary>
        Public Property MAware As Boolean Implements IMAware.MAware

        ''' <summary>The bounding box (empty for an empty geometry).</summary>
        Public ReadOnly Property Envelope As IEnvelope Implements IGeometry.Envelope
            Get
                Dim box As New Envelope With {.SpatialReference = SpatialReference}
                If Not IsEmpty Then
                    Dim extent = ToNts(Me).EnvelopeInternal
                    box.XMin = extent.MinX : box.YMin = extent.MinY : box.XMax = extent.MaxX : box.YMax = extent.MaxY
                End If
                Return box
            End Get
        End Property

        ''' <summary>Takes on a new spatial reference; coordinates stay (no reprojection between two known, different systems).</summary>
        Public Sub Project(newReferenceSystem As ISpatialReference) Implements IGeometry.Project
            If Not CoordinateSystemBase.AreSame(SpatialReference, newReferenceSystem) Then
                Throw New NotSupportedException("The stand-in does not reproject between different coordinate systems.")
            End If
            SpatialReference = newReferenceSystem
        End Sub

        ''' <summary>A deep copy.</summary>
        Public Function Clone() As IClone Implements IClone.Clone
            Dim copy = DirectCast(MemberwiseClone(), GeometryBase)
            copy.DetachData()
            Return copy
        End Function

        ''' <summary>After MemberwiseClone: replaces shared storage by copies.</summary>
        Friend Overridable Sub DetachData()
        End Sub

        ''' <summary>A new point at a coordinate, with this geometry's awareness and spatial reference.</summary>
        Friend Function NewPoint(c As Nts.Coordinate) As Point
            Dim result As New Point With {.ZAware = ZAware, .MAware = MAware, .SpatialReference = SpatialReference}
            result.PutCoords(c.X, c.Y)
            result.Z = c.Z
            result.M = c.M
            Return result
        End Function

        ''' <summary>Turns an NTS result into a stand-in geometry of the given dimension (-1: the result's own).</summary>
        Private Function Result(shape As Nts.Geometry, dimension As Integer) As IGeometry
            If dimension < 0 Then dimension = Math.Max(0, CInt(shape.Dimension))
            Dim output = NtsBridge.FromNts(shape, ZAware, MAware, dimension)
            output.SpatialReference = SpatialReference
            Return output
        End Function

        Private ReadOnly Property OwnDimension As Integer
            Get
                Return Math.Max(0, CInt(ToNts(Me).Dimension))
            End Get
        End Property

        Public Function Contains(other As IGeometry) As Boolean Implements IRelationalOperator.Contains
            Return ToNts(Me).Contains(ToNts(other))
        End Function

        Public Function Within(other As IGeometry) As Boolean Implements IRelationalOperator.Within
            Return ToNts(Me).Within(ToNts(other))
        End Function

        Public Function Touches(other As IGeometry) As Boolean Implements IRelationalOperator.Touches
            Return ToNts(Me).Touches(ToNts(other))
        End Function

        Public Function Crosses(other As IGeometry) As Boolean Implements IRelationalOperator.Crosses
            Return ToNts(Me).Crosses(ToNts(other))
        End Function

        Public Function Overlaps(other As IGeometry) As Boolean Implements IRelationalOperator.Overlaps
            Return ToNts(Me).Overlaps(ToNts(other))
        End Function

        Public Function Disjoint(other As IGeometry) As Boolean Implements IRelationalOperator.Disjoint
            Return ToNts(Me).Disjoint(ToNts(other))
        End Function

        ''' <summary>Minimum planar distance; 0 when the two touch or overlap.</summary>
        Public Function ReturnDistance(other As IGeometry) As Double Implements IProximityOperator.ReturnDistance
            Return ToNts(Me).Distance(ToNts(other))
        End Function

        ''' <summary>The point of this geometry nearest to p.</summary>
        Public Function ReturnNearestPoint(p As IPoint, extension As esriSegmentExtension) As IPoint Implements IProximityOperator.ReturnNearestPoint
            Dim nearest = NetTopologySuite.Operation.Distance.DistanceOp.NearestPoints(ToNts(Me), ToNts(p))(0)
            Return NewPoint(New Nts.Coordinate(nearest.X, nearest.Y))
        End Function

        ''' <summary>Valid (polygons) or simple (other shapes) in NTS terms.</summary>
        Public ReadOnly Property IsSimple As Boolean Implements ITopologicalOperator.IsSimple
            Get
                Dim shape = ToNts(Me)
                Return If(TypeOf shape Is Nts.IPolygonal, shape.IsValid, shape.IsSimple)
            End Get
        End Property

        ''' <summary>Repairs the geometry in place (polygons; other shapes are left as they are).</summary>
        Public Overridable Sub Simplify() Implements ITopologicalOperator.Simplify
        End Sub

        Public Function ConvexHull() As IGeometry Implements ITopologicalOperator.ConvexHull
            Return Result(ToNts(Me).ConvexHull(), -1)
        End Function

        Public Function Buffer(distance As Double) As IGeometry Implements ITopologicalOperator.Buffer
            Return Result(ToNts(Me).Buffer(distance), 2)
        End Function

        Public Function Union(other As IGeometry) As IGeometry Implements ITopologicalOperator.Union
            Return Result(ToNts(Me).Union(ToNts(other)), OwnDimension)
        End Function

        Public Function Intersect(other As IGeometry, resultDimension As esriGeometryDimension) As IGeometry Implements ITopologicalOperator.Intersect
            Dim dimension As Integer
            Select Case resultDimension
                Case esriGeometryDimension.esriGeometry0Dimension : dimension = 0
                Case esriGeometryDimension.esriGeometry1Dimension : dimension = 1
                Case esriGeometryDimension.esriGeometry2Dimension : dimension = 2
                Case Else : dimension = OwnDimension
            End Select
            Return Result(ToNts(Me).Intersection(ToNts(other)), dimension)
        End Function

        Public Function Difference(other As IGeometry) As IGeometry Implements ITopologicalOperator.Difference
            Return Result(ToNts(Me).Difference(ToNts(other)), OwnDimension)
        End Function

        Public ReadOnly Property Boundary As IGeometry Implements ITopologicalOperator.Boundary
            Get
                Return Result(ToNts(Me).Boundary, Math.Max(0, OwnDimension - 1))
            End Get
        End Property

    End Class

    ''' <summary>A point; empty (X and Y NaN) until its coordinates are put.</summary>
    Partial Public Class Point
        Inherits GeometryBase
        Implements IPoint

        Public Property X As Double = Double.NaN Implements IPoint.X
        Public Property Y As Double = Double.NaN Implements IPoint.Y

        ''' <summary>The Z value; NaN when there is none.</summary>
        Public Property Z As Double = Double.NaN Implements IPoint.Z

        ''' <summary>The M value; NaN when there is none.</summary>
        Public Property M As Double = Double.NaN Implements IPoint.M

        Public Sub PutCoords(X As Double, Y As Double) Implements IPoint.PutCoords
            Me.X = X
            Me.Y = Y
        End Sub

        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryPoint
            End Get
        End Property

        Public Overrides ReadOnly Property IsEmpty As Boolean
            Get
                Return Double.IsNaN(X) OrElse Double.IsNaN(Y)
            End Get
        End Property

        Public Overrides Sub SetEmpty()
            X = Double.NaN : Y = Double.NaN : Z = Double.NaN : M = Double.NaN
        End Sub

    End Class

    Public Class PointClass
        Inherits Point
    End Class

    ''' <summary>A bounding box.</summary>
    Friend Class Envelope
        Inherits GeometryBase
        Implements IEnvelope

        Public Property XMin As Double = Double.NaN Implements IEnvelope.XMin
        Public Property YMin As Double = Double.NaN Implements IEnvelope.YMin
        Public Property XMax As Double = Double.NaN Implements IEnvelope.XMax
        Public Property YMax As Double = Double.NaN Implements IEnvelope.YMax

        Public ReadOnly Property Width As Double Implements IEnvelope.Width
            Get
                Return XMax - XMin
            End Get
        End Property

        Public ReadOnly Property Height As Double Implements IEnvelope.Height
            Get
                Return YMax - YMin
            End Get
        End Property

        Public ReadOnly Property LowerLeft As IPoint Implements IEnvelope.LowerLeft
            Get
                Return NewPoint(New Nts.Coordinate(XMin, YMin))
            End Get
        End Property

        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryEnvelope
            End Get
        End Property

        Public Overrides ReadOnly Property IsEmpty As Boolean
            Get
                Return Double.IsNaN(XMin)
            End Get
        End Property

        Public Overrides Sub SetEmpty()
            XMin = Double.NaN : YMin = Double.NaN : XMax = Double.NaN : YMax = Double.NaN
        End Sub

    End Class

    ''' <summary>A geometry made of vertex lists (parts), each vertex an NTS coordinate with Z and M.</summary>
    Public MustInherit Class VertexGeometry
        Inherits GeometryBase
        Implements IPointCollection

        ''' <summary>The parts' vertices; a multipoint keeps all its points in one part.</summary>
        Friend Parts As New List(Of List(Of Nts.CoordinateZM))

        Friend Overrides Sub DetachData()
            Parts = Parts.Select(Function(part) part.Select(AddressOf CopyOf).ToList()).ToList()
        End Sub

        ''' <summary>A copy of a coordinate, Z and M kept (NaN where absent).</summary>
        Friend Shared Function CopyOf(c As Nts.Coordinate) As Nts.CoordinateZM
            Return New Nts.CoordinateZM(c.X, c.Y, c.Z, c.M)
        End Function

        ''' <summary>The coordinate of a point, Z and M kept.</summary>
        Friend Shared Function CoordinateOf(p As IPoint) As Nts.CoordinateZM
            Return New Nts.CoordinateZM(p.X, p.Y, p.Z, p.M)
        End Function

        Public Overrides ReadOnly Property IsEmpty As Boolean
            Get
                Return PointCount = 0
            End Get
        End Property

        Public Overrides Sub SetEmpty()
            Parts.Clear()
        End Sub

        Public ReadOnly Property PointCount As Integer Implements IPointCollection.PointCount
            Get
                Return Parts.Sum(Function(part) part.Count)
            End Get
        End Property

        ''' <summary>A copy of vertex i, counted over all parts.</summary>
        Public ReadOnly Property Point(i As Integer) As IPoint Implements IPointCollection.Point
            Get
                Dim at = Locate(i)
                Return NewPoint(Parts(at.Part)(at.Index))
            End Get
        End Property

        ''' <summary>Appends a copy of the point to the last part.</summary>
        Public Sub AddPoint(inPoint As IPoint, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing) Implements IPointCollection.AddPoint
            If Parts.Count = 0 Then Parts.Add(New List(Of Nts.CoordinateZM))
            Parts(Parts.Count - 1).Add(CoordinateOf(inPoint))
        End Sub

        Public Sub AddPointCollection(newPoints As IPointCollection) Implements IPointCollection.AddPointCollection
            Dim count = newPoints.PointCount
            For i = 0 To count - 1
                AddPoint(newPoints.Point(i))
            Next
        End Sub

        Public Sub UpdatePoint(i As Integer, p As IPoint) Implements IPointCollection.UpdatePoint
            Dim at = Locate(i)
            Parts(at.Part)(at.Index) = CoordinateOf(p)
        End Sub

        Private Function Locate(i As Integer) As (Part As Integer, Index As Integer)
            For part = 0 To Parts.Count - 1
                If i < Parts(part).Count Then Return (part, i)
                i -= Parts(part).Count
            Next
            Throw New ArgumentOutOfRangeException(NameOf(i))
        End Function

    End Class

    Partial Public Class Multipoint
        Inherits VertexGeometry
        Implements IMultipoint

        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryMultipoint
            End Get
        End Property

    End Class

    Public Class MultipointClass
        Inherits Multipoint
    End Class

    ''' <summary>A geometry of connected straight segments: line, path, ring, polyline, polygon.</summary>
    Public MustInherit Class CurveGeometry
        Inherits VertexGeometry
        Implements ICurve, ISegmentCollection

        ''' <summary>Consecutive vertex pairs of every part.</summary>
        Friend Iterator Function SegmentPairs() As IEnumerable(Of (A As Nts.CoordinateZM, B As Nts.CoordinateZM))
            For Each part In Parts
                For i = 1 To part.Count - 1
                    Yield (part(i - 1), part(i))
                Next
            Next
        End Function

        ''' <summary>The coordinate a fraction t of the way from a to b, Z and M interpolated.</summary>
        Private Shared Function Interpolate(a As Nts.CoordinateZM, b As Nts.CoordinateZM, t As Double) As Nts.CoordinateZM
            If t = 0 Then Return CopyOf(a)
            Return New Nts.CoordinateZM(a.X + (b.X - a.X) * t, a.Y + (b.Y - a.Y) * t, a.Z + (b.Z - a.Z) * t, a.M + (b.M - a.M) * t)
        End Function

        ''' <summary>Writes a coordinate into a caller's point, with this geometry's awareness (Z/M NaN when not aware).</summary>
        Private Sub Fill(outPoint As IPoint, c As Nts.CoordinateZM)
            outPoint.PutCoords(c.X, c.Y)
            outPoint.Z = If(ZAware, c.Z, Double.NaN)
            outPoint.M = If(MAware, c.M, Double.NaN)
            CType(outPoint, IZAware).ZAware = ZAware
            CType(outPoint, IMAware).MAware = MAware
            outPoint.SpatialReference = SpatialReference
        End Sub

        ''' <summary>Planar length over all parts.</summary>
        Public ReadOnly Property Length As Double Implements ICurve.Length
            Get
                Return SegmentPairs().Sum(Function(s) s.A.Distance(s.B))
            End Get
        End Property

        ''' <summary>The first vertex; setting it on an empty or one-vertex curve adds it in front.</summary>
        Public Property FromPoint As IPoint Implements ICurve.FromPoint
            Get
                If IsEmpty Then Return New Point With {.SpatialReference = SpatialReference}
                Return NewPoint(Parts.First(Function(part) part.Count > 0)(0))
            End Get
            Set(value As IPoint)
                If Parts.Count = 0 Then Parts.Add(New List(Of Nts.CoordinateZM))
                Dim part = Parts(0)
                If part.Count < 2 Then part.Insert(0, CoordinateOf(value)) Else part(0) = CoordinateOf(value)
            End Set
        End Property

        ''' <summary>The last vertex; setting it on an empty or one-vertex curve appends it.</summary>
        Public Property ToPoint As IPoint Implements ICurve.ToPoint
            Get
                If IsEmpty Then Return New Point With {.SpatialReference = SpatialReference}
                Dim part = Parts.Last(Function(p) p.Count > 0)
                Return NewPoint(part(part.Count - 1))
            End Get
            Set(value As IPoint)
                If Parts.Count = 0 Then Parts.Add(New List(Of Nts.CoordinateZM))
                Dim part = Parts(Parts.Count - 1)
                If part.Count < 2 Then part.Add(CoordinateOf(value)) Else part(part.Count - 1) = CoordinateOf(value)
            End Set
        End Property

        Public ReadOnly Property IsClosed As Boolean Implements ICurve.IsClosed
            Get
                If IsEmpty Then Return False
                Dim first = FromPoint, last = ToPoint
                Return first.X = last.X AndAlso first.Y = last.Y
            End Get
        End Property

        ''' <summary>Fills outPoint with the point at a distance (or a ratio of the length) along the curve.</summary>
        Public Sub QueryPoint(extension As esriSegmentExtension, DistanceAlongCurve As Double, asRatio As Boolean, outPoint As IPoint) Implements ICurve.QueryPoint
            If IsEmpty Then
                outPoint.SetEmpty()
                Return
            End If
            Dim total = Length
            Dim target = Math.Max(0, Math.Min(total, If(asRatio, DistanceAlongCurve * total, DistanceAlongCurve)))
            Dim walked = 0.0
            For Each s In SegmentPairs()
                Dim size = s.A.Distance(s.B)
                If size > 0 AndAlso walked + size >= target Then
                    Fill(outPoint, Interpolate(s.A, s.B, (target - walked) / size))
                    Return
                End If
                walked += size
            Next
            Dim lastPart = Parts.Last(Function(p) p.Count > 0)
            Fill(outPoint, lastPart(lastPart.Count - 1))
        End Sub

        ''' <summary>Fills outPoint with the nearest point of the curve to inPoint, and gives its distance along and from the curve.</summary>
        Public Sub QueryPointAndDistance(extension As esriSegmentExtension, inPoint As IPoint, asRatio As Boolean, outPoint As IPoint, ByRef DistanceAlongCurve As Double, ByRef distanceFromCurve As Double, ByRef bRightSide As Boolean) Implements ICurve.QueryPointAndDistance
            Dim p As New Nts.Coordinate(inPoint.X, inPoint.Y)
            Dim best = Double.MaxValue, walked = 0.0
            Dim nearest As Nts.CoordinateZM = Nothing
            For Each s In SegmentPairs()
                Dim dx = s.B.X - s.A.X, dy = s.B.Y - s.A.Y, size = s.A.Distance(s.B)
                Dim t = If(size = 0, 0, Math.Max(0, Math.Min(1, ((p.X - s.A.X) * dx + (p.Y - s.A.Y) * dy) / (size * size))))
                Dim c = Interpolate(s.A, s.B, t)
                Dim d = c.Distance(p)
                If d < best Then
                    best = d
                    nearest = c
                    DistanceAlongCurve = walked + t * size
                    bRightSide = dx * (p.Y - s.A.Y) - dy * (p.X - s.A.X) < 0
                End If
                walked += size
            Next
            If nearest Is Nothing Then
                outPoint.SetEmpty()
                Return
            End If
            If asRatio AndAlso walked > 0 Then DistanceAlongCurve /= walked
            distanceFromCurve = best
            Fill(outPoint, nearest)
        End Sub

        ''' <summary>Reverses the order of the parts and of the vertices in each part.</summary>
        Public Sub ReverseOrientation() Implements ICurve.ReverseOrientation
            Parts.Reverse()
            For Each part In Parts
                part.Reverse()
            Next
        End Sub

        Public ReadOnly Property SegmentCount As Integer Implements ISegmentCollection.SegmentCount
            Get
                Return SegmentPairs().Count()
            End Get
        End Property

        ''' <summary>A copy of segment i, counted over all parts.</summary>
        Public ReadOnly Property Segment(i As Integer) As ISegment Implements ISegmentCollection.Segment
            Get
                Dim s = SegmentPairs().ElementAt(i)
                Dim result As New Line With {.ZAware = ZAware, .MAware = MAware, .SpatialReference = SpatialReference}
                result.Parts.Add(New List(Of Nts.CoordinateZM) From {CopyOf(s.A), CopyOf(s.B)})
                Return result
            End Get
        End Property

        ''' <summary>Appends a segment to the last part when it starts where that part ends, else starts a new part.</summary>
        Public Sub AddSegment(inSegment As ISegment, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing) Implements ISegmentCollection.AddSegment
            Dim a = CoordinateOf(inSegment.FromPoint), b = CoordinateOf(inSegment.ToPoint)
            Dim last = If(Parts.Count > 0, Parts(Parts.Count - 1), Nothing)
            If last IsNot Nothing AndAlso last.Count > 0 AndAlso last(last.Count - 1).Equals2D(a) Then
                last.Add(b)
            Else
                Parts.Add(New List(Of Nts.CoordinateZM) From {a, b})
            End If
        End Sub

    End Class

    ''' <summary>A straight segment between two vertices.</summary>
    Friend Class Line
        Inherits CurveGeometry
        Implements ISegment

        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryLine
            End Get
        End Property

    End Class

    ''' <summary>One part of a polyline.</summary>
    Friend Class Path
        Inherits CurveGeometry
        Implements IPath

        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryPath
            End Get
        End Property

    End Class

    ''' <summary>One ring of a polygon.</summary>
    Friend Class Ring
        Inherits CurveGeometry
        Implements IRing

        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryRing
            End Get
        End Property

    End Class

    ''' <summary>A curve of several parts (paths or rings), seen as a geometry collection.</summary>
    Public MustInherit Class PolycurveGeometry
        Inherits CurveGeometry
        Implements IGeometryCollection

        ''' <summary>A new, empty part object of this kind (Path or Ring).</summary>
        Friend MustOverride Function NewPart() As CurveGeometry

        ''' <summary>Part index as a Path or Ring that shares its vertices with this geometry.</summary>
        Friend Function PartGeometry(index As Integer) As CurveGeometry
            Dim part = NewPart()
            part.ZAware = ZAware : part.MAware = MAware : part.SpatialReference = SpatialReference
            part.Parts.Add(Parts(index))
            Return part
        End Function

        Public ReadOnly Property GeometryCount As Integer Implements IGeometryCollection.GeometryCount
            Get
                Return Parts.Count
            End Get
        End Property

        Public ReadOnly Property Geometry(index As Integer) As IGeometry Implements IGeometryCollection.Geometry
            Get
                Return PartGeometry(index)
            End Get
        End Property

        ''' <summary>Adds a copy of each part of a path, ring, segment or curve.</summary>
        Public Sub AddGeometry(inGeometry As IGeometry, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing) Implements IGeometryCollection.AddGeometry
            For Each part In DirectCast(inGeometry, VertexGeometry).Parts.ToList()
                Parts.Add(part.Select(AddressOf CopyOf).ToList())
            Next
        End Sub

    End Class

    Partial Public Class Polyline
        Inherits PolycurveGeometry
        Implements IPolyline

        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryPolyline
            End Get
        End Property

        Friend Overrides Function NewPart() As CurveGeometry
            Return New Path
        End Function

    End Class

    Public Class PolylineClass
        Inherits Polyline
    End Class

    Partial Public Class Polygon
        Inherits PolycurveGeometry
        Implements IPolygon4, IArea

        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryPolygon
            End Get
        End Property

        Friend Overrides Function NewPart() As CurveGeometry
            Return New Ring
        End Function

        ''' <summary>The vertices of a part as a closed NTS ring.</summary>
        Friend Shared Function ClosedRing(part As List(Of Nts.CoordinateZM)) As Nts.Coordinate()
            Dim ring = part.Select(AddressOf CopyOf).Cast(Of Nts.Coordinate).ToList()
            If ring.Count > 0 AndAlso Not ring(0).Equals2D(ring(ring.Count - 1)) Then ring.Add(CopyOf(ring(0)))
            Return ring.ToArray()
        End Function

        ''' <summary>Signed area of a part: clockwise positive (the ArcObjects sign).</summary>
        Friend Shared Function RingArea(part As List(Of Nts.CoordinateZM)) As Double
            If part.Count < 3 Then Return 0
            Return NetTopologySuite.Algorithm.Area.OfRingSigned(ClosedRing(part))
        End Function

        ''' <summary>Groups the parts: each group is an exterior ring (clockwise) followed by the holes it contains.
        ''' A hole that no exterior ring contains counts as an exterior ring.</summary>
        Friend Function RingGroups() As List(Of List(Of Integer))
            Dim groups As New List(Of List(Of Integer))
            Dim areas = Parts.Select(AddressOf RingArea).ToList()
            Dim shells = Enumerable.Range(0, Parts.Count).Where(Function(i) areas(i) > 0).OrderBy(Function(i) areas(i)).ToList()
            Dim shellShapes = shells.Select(Function(i) NtsBridge.Factory.CreatePolygon(ClosedRing(Parts(i)))).ToList()
            Dim byShell = shells.ToDictionary(Function(i) i, Function(i) New List(Of Integer) From {i})
            For i = 0 To Parts.Count - 1
                If areas(i) > 0 OrElse Parts(i).Count = 0 Then Continue For
                Dim hole = NtsBridge.Factory.CreatePolygon(ClosedRing(Parts(i)))
                Dim owner = Enumerable.Range(0, shells.Count).Where(Function(k) shellShapes(k).Covers(hole)).DefaultIfEmpty(-1).First()
                If owner < 0 Then groups.Add(New List(Of Integer) From {i}) Else byShell(shells(owner)).Add(i)
            Next
            groups.InsertRange(0, byShell.Keys.OrderBy(Function(i) i).Select(Function(i) byShell(i)))
            Return groups
        End Function

        ''' <summary>The group whose exterior ring is the given ring (same vertices).</summary>
        Private Function GroupOf(exteriorRing As IRing) As List(Of Integer)
            Dim wanted = DirectCast(exteriorRing, VertexGeometry).Parts(0)
            Return RingGroups().FirstOrDefault(Function(g) Parts(g(0)) Is wanted OrElse
                Parts(g(0)).Count = wanted.Count AndAlso Parts(g(0)).Zip(wanted, Function(a, b) a.Equals2D(b)).All(Function(same) same))
        End Function

        Private Function Bag(indices As IEnumerable(Of Integer)) As IGeometryBag
            Dim result As New GeometryBag With {.SpatialReference = SpatialReference}
            For Each i In indices
                result.Items.Add(PartGeometry(i))
            Next
            Return result
        End Function

        Public ReadOnly Property ExteriorRingCount As Integer Implements IPolygon.ExteriorRingCount
            Get
                Return RingGroups().Count
            End Get
        End Property

        Public ReadOnly Property ExteriorRingBag As IGeometryBag Implements IPolygon4.ExteriorRingBag
            Get
                Return Bag(RingGroups().Select(Function(g) g(0)))
            End Get
        End Property

        Public ReadOnly Property InteriorRingCount(exteriorRing As IRing) As Integer Implements IPolygon4.InteriorRingCount
            Get
                Dim group = GroupOf(exteriorRing)
                Return If(group Is Nothing, 0, group.Count - 1)
            End Get
        End Property

        Public ReadOnly Property InteriorRingBag(exteriorRing As IRing) As IGeometryBag Implements IPolygon4.InteriorRingBag
            Get
                Dim group = GroupOf(exteriorRing)
                Return Bag(If(group Is Nothing, New List(Of Integer), group.Skip(1)))
            End Get
        End Property

        ''' <summary>Closes every ring whose last vertex is not its first.</summary>
        Public Sub Close() Implements IPolygon.Close
            For Each part In Parts
                If part.Count > 0 AndAlso Not part(0).Equals2D(part(part.Count - 1)) Then part.Add(CopyOf(part(0)))
            Next
        End Sub

        ''' <summary>Signed area: clockwise exterior rings add, counter-clockwise holes subtract.</summary>
        Public ReadOnly Property Area As Double Implements IArea.Area
            Get
                Return Parts.Sum(AddressOf RingArea)
            End Get
        End Property

        Public ReadOnly Property Centroid As IPoint Implements IArea.Centroid
            Get
                Return NewPoint(ToNts(Me).Centroid.Coordinate)
            End Get
        End Property

        Public ReadOnly Property LabelPoint As IPoint Implements IArea.LabelPoint
            Get
                Return NewPoint(ToNts(Me).InteriorPoint.Coordinate)
            End Get
        End Property

        ''' <summary>Repairs the polygon (NTS GeometryFixer) and orients its rings: exterior clockwise, holes counter-clockwise.</summary>
        Public Overrides Sub Simplify()
            Dim repaired = NetTopologySuite.Geometries.Utilities.GeometryFixer.Fix(ToNts(Me))
            Parts = DirectCast(NtsBridge.FromNts(repaired, ZAware, MAware, 2), Polygon).Parts
        End Sub

    End Class

    Public Class PolygonClass
        Inherits Polygon
    End Class

    ''' <summary>A list of geometries of any kind.</summary>
    Partial Public Class GeometryBag
        Inherits GeometryBase
        Implements IGeometryBag, IGeometryCollection

        Friend Items As New List(Of IGeometry)

        Friend Overrides Sub DetachData()
            Items = Items.Select(Function(g) DirectCast(CType(g, IClone).Clone(), IGeometry)).ToList()
        End Sub

        Public ReadOnly Property GeometryCount As Integer Implements IGeometryCollection.GeometryCount
            Get
                Return Items.Count
            End Get
        End Property

        Public ReadOnly Property Geometry(index As Integer) As IGeometry Implements IGeometryCollection.Geometry
            Get
                Return Items(index)
            End Get
        End Property

        ''' <summary>Adds the geometry itself (not a copy).</summary>
        Public Sub AddGeometry(inGeometry As IGeometry, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing) Implements IGeometryCollection.AddGeometry
            Items.Add(inGeometry)
        End Sub

        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryBag
            End Get
        End Property

        Public Overrides ReadOnly Property IsEmpty As Boolean
            Get
                Return Items.Count = 0
            End Get
        End Property

        Public Overrides Sub SetEmpty()
            Items.Clear()
        End Sub

    End Class

    Public Class GeometryBagClass
        Inherits GeometryBag
    End Class

End Namespace
