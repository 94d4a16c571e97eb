' Stand-in for ESRI ArcObjects: hands the stand-in's geometries and spatial references on to
' NetTopologySuite and back. Coordinates travel as NTS coordinates carrying Z and M (NaN where absent).
Imports Nts = NetTopologySuite.Geometries

Namespace ESRI.ArcGIS.Geometry

    Friend Module NtsBridge

        ''' <summary>The factory of every NTS geometry made here; its sequences keep the coordinates' Z and M.</summary>
        Friend ReadOnly Factory As New Nts.GeometryFactory(New Nts.PrecisionModel(), 0, Nts.Implementation.CoordinateArraySequenceFactory.Instance)

        ''' <summary>The NetTopologySuite geometry of a stand-in geometry (Nothing for Nothing).</summary>
        Friend Function ToNts(shape As IGeometry) As NetTopologySuite.Geometries.Geometry
            If shape Is Nothing Then Return Nothing
            If TypeOf shape Is Point Then
                Dim p = DirectCast(shape, Point)
                Return If(p.IsEmpty, Factory.CreatePoint(), Factory.CreatePoint(New Nts.CoordinateZM(p.X, p.Y, p.Z, p.M)))
            End If
            If TypeOf shape Is Envelope Then
                Dim box = DirectCast(shape, Envelope)
                Return If(box.IsEmpty, Factory.CreatePolygon(), Factory.ToGeometry(New Nts.Envelope(box.XMin, box.XMax, box.YMin, box.YMax)))
            End If
            If TypeOf shape Is GeometryBag Then
                Return Factory.CreateGeometryCollection(DirectCast(shape, GeometryBag).Items.Select(AddressOf ToNts).ToArray())
            End If
            Dim parts = DirectCast(shape, VertexGeometry).Parts
            If TypeOf shape Is Multipoint Then
                Return Factory.CreateMultiPoint(parts.SelectMany(Function(part) part).Select(Function(c) Factory.CreatePoint(VertexGeometry.CopyOf(c))).ToArray())
            End If
            If TypeOf shape Is Polygon Then
                Dim polygons = DirectCast(shape, Polygon).RingGroups().
                    Where(Function(group) Polygon.ClosedRing(parts(group(0))).Length >= 4).
                    Select(Function(group) Factory.CreatePolygon(Factory.CreateLinearRing(Polygon.ClosedRing(parts(group(0)))),
                        group.Skip(1).Select(Function(i) Polygon.ClosedRing(parts(i))).Where(Function(ring) ring.Length >= 4).
                        Select(Function(ring) Factory.CreateLinearRing(ring)).ToArray())).ToArray()
                Return If(polygons.Length = 1, CType(polygons(0), Nts.Geometry), Factory.CreateMultiPolygon(polygons))
            End If
            Dim closeParts = TypeOf shape Is Ring
            Dim lines = parts.Select(Function(part) If(closeParts, Polygon.ClosedRing(part), part.Select(AddressOf VertexGeometry.CopyOf).Cast(Of Nts.Coordinate).ToArray())).
                Where(Function(coordinates) coordinates.Length >= 2).Select(Function(coordinates) Factory.CreateLineString(coordinates)).ToArray()
            Return If(lines.Length = 1, CType(lines(0), Nts.Geometry), Factory.CreateMultiLineString(lines))
        End Function

        ''' <summary>A new stand-in geometry (Point, Multipoint, Polyline or Polygon) from a NetTopologySuite geometry.</summary>
        Friend Function FromNts(geometry As NetTopologySuite.Geometries.Geometry, zAware As Boolean, mAware As Boolean) As IGeometry
            If geometry Is Nothing Then Return Nothing
            If TypeOf geometry Is Nts.Point Then
                Dim result As New Point With {.ZAware = zAware, .MAware = mAware}
                If Not geometry.IsEmpty Then
                    Dim c = geometry.Coordinate
                    result.PutCoords(c.X, c.Y)
                    result.Z = c.Z
                    result.M = c.M
                End If
                Return result
            End If
            Return FromNts(geometry, zAware, mAware, Math.Max(0, CInt(geometry.Dimension)))
        End Function

        ''' <summary>A new Multipoint (dimension 0), Polyline (1) or Polygon (2) from the parts of that dimension in an NTS geometry.
        ''' Polygon rings come oriented the ArcObjects way: exterior clockwise, holes counter-clockwise.</summary>
        Friend Function FromNts(geometry As NetTopologySuite.Geometries.Geometry, zAware As Boolean, mAware As Boolean, dimension As Integer) As IGeometry
            Dim pieces = Flatten(geometry).Where(Function(g) CInt(g.Dimension) = dimension AndAlso Not g.IsEmpty).ToList()
            Dim result As VertexGeometry
            Select Case dimension
                Case 0
                    result = New Multipoint
                    If pieces.Count > 0 Then result.Parts.Add(pieces.Select(Function(g) VertexGeometry.CopyOf(g.Coordinate)).ToList())
                Case 1
                    result = New Polyline
                    For Each line In pieces
                        result.Parts.Add(line.Coordinates.Select(AddressOf VertexGeometry.CopyOf).ToList())
                    Next
                Case Else
                    result = New Polygon
                    For Each shape As Nts.Polygon In pieces
                        result.Parts.Add(Oriented(shape.ExteriorRing, True))
                        For Each hole In shape.InteriorRings
                            result.Parts.Add(Oriented(hole, False))
                        Next
                    Next
            End Select
            result.ZAware = zAware
            result.MAware = mAware
            Return result
        End Function

        ''' <summary>The non-collection parts of an NTS geometry.</summary>
        Private Iterator Function Flatten(geometry As Nts.Geometry) As IEnumerable(Of Nts.Geometry)
            If TypeOf geometry Is Nts.GeometryCollection Then
                For i = 0 To geometry.NumGeometries - 1
                    For Each piece In Flatten(geometry.GetGeometryN(i))
                        Yield piece
                    Next
                Next
            Else
                Yield geometry
            End If
        End Function

        ''' <summary>The vertices of a ring, clockwise or counter-clockwise.</summary>
        Private Function Oriented(ring As Nts.LineString, clockwise As Boolean) As List(Of Nts.CoordinateZM)
            Dim coordinates = ring.Coordinates.Select(AddressOf VertexGeometry.CopyOf).ToList()
            If NetTopologySuite.Algorithm.Orientation.IsCCW(ring.CoordinateSequence) = clockwise Then coordinates.Reverse()
            Return coordinates
        End Function

        ''' <summary>A spatial reference from the WKT of a .prj file (an unknown coordinate system for "" or Nothing).</summary>
        Friend Function SpatialReferenceFromWkt(wkt As String) As ISpatialReference
            If String.IsNullOrWhiteSpace(wkt) Then Return New UnknownCoordinateSystem
            Dim definition = WktNode.Parse(wkt)
            Dim result As CoordinateSystemBase
            Select Case definition.Keyword
                Case "GEOGCS" : result = New GeographicCoordinateSystem
                Case "PROJCS" : result = New ProjectedCoordinateSystem
                Case Else : result = New UnknownCoordinateSystem
            End Select
            result.Wkt = wkt
            result.Definition = definition
            Return result
        End Function

        ''' <summary>The WKT that was read for a spatial reference ("" when unknown).</summary>
        Friend Function SpatialReferenceToWkt(reference As ISpatialReference) As String
            Return If(TryCast(reference, CoordinateSystemBase)?.Wkt, "")
        End Function

    End Module

End Namespace
