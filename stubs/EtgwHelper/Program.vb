' Stand-in for the add-in's external helper program (m_etgw in GeoTools.PolygonTools): a small replacement
' that does the geometry work with NetTopologySuite. It is not the original program.
'
' Command line: -<Switch> "v1,v2,...,vn" -101 "<owner hwnd>   (the closing quote of the hwnd may be missing)
' Files (written and read back by ETWizard102.Pub.WTmoduleClass): plain text, one vertex a line,
' "<id> <part> <x> <y>" with invariant numbers; consecutive lines with the same id and part form one
' point set, path or ring, and consecutive lines with the same id one record (output records carry the
' source id, or a running number where there is none).
' Exit code: -count on success, 0 when -Gaps finds no gap, 1 for bad arguments, 2 for an error while working. 1000001 (cancel) is never returned: this stand-in shows no window.
Imports System.Globalization
Imports System.IO
Imports NetTopologySuite.Geometries
Imports NetTopologySuite.Operation.Linemerge
Imports NetTopologySuite.Operation.Polygonize
Imports NetTopologySuite.Operation.Union
Imports NetTopologySuite.Triangulate

Module Program

    Private ReadOnly Factory As New GeometryFactory()
    Private ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture

    ''' <summary>Runs the switch named by the first argument on the comma-separated values of the second.</summary>
    Function Main(args As String()) As Integer
        If args.Length < 2 Then Return 1
        Dim values = args(1).Trim(""""c).Split(","c)
        Try
            Select Case args(0)
                Case "-ThiessenPolys"
                    If values.Length < 4 Then Return 1
                    Return -Thiessen(values(0), values(1), Num(values(3)))
                Case "-AggPolys"
                    If values.Length < 4 Then Return 1
                    Return -Aggregate(values(0), values(1), Num(values(3)))
                Case "-Centerlines"
                    If values.Length < 5 Then Return 1
                    Return -Centerlines(values(0), values(1), Num(values(2)), Num(values(3)), Num(values(4)))
                Case "-PolysFromArcs"
                    If values.Length < 2 Then Return 1
                    Return -PolysFromArcs(values(0), values(1), If(values.Length > 2, Num(values(2)), 0.0))
                Case "-Gaps"
                    If values.Length < 3 Then Return 1
                    Return -Gaps(values(0), values(1), Num(values(2)))
                Case Else
                    Return 1
            End Select
        Catch ex As Exception
            Console.Error.WriteLine(ex.Message)
            Return 2
        End Try
    End Function

    ''' <summary>Parses an invariant number ("0.5", "1E-05"); "" gives 0.</summary>
    Private Function Num(s As String) As Double
        If s.Trim() = "" Then Return 0
        Return Double.Parse(s, NumberStyles.Float, Inv)
    End Function

#Region "Files"

    ''' <summary>Reads the vertex lines as (id, list of point sets) in file order.</summary>
    Private Function ReadParts(file As String) As List(Of KeyValuePair(Of Integer, List(Of Coordinate())))
        Dim result As New List(Of KeyValuePair(Of Integer, List(Of Coordinate())))
        Dim lastId As Integer = Integer.MinValue, lastPart As Integer = Integer.MinValue
        Dim current As List(Of Coordinate) = Nothing
        For Each line In System.IO.File.ReadLines(file)
            Dim t = line.Split(" "c)
            If t.Length < 4 Then Continue For
            Dim id = Integer.Parse(t(0), Inv), part = Integer.Parse(t(1), Inv)
            If result.Count = 0 OrElse id <> lastId Then
                result.Add(New KeyValuePair(Of Integer, List(Of Coordinate()))(id, New List(Of Coordinate())))
                lastPart = Integer.MinValue
            End If
            If part <> lastPart Then
                current = New List(Of Coordinate)
                result(result.Count - 1).Value.Add(Nothing)
            End If
            current.Add(New Coordinate(Num(t(2)), Num(t(3))))
            result(result.Count - 1).Value(result(result.Count - 1).Value.Count - 1) = current.ToArray()
            lastId = id : lastPart = part
        Next
        Return result
    End Function

    ''' <summary>Reads each id's rings as one polygonal geometry (nested rings become holes).</summary>
    Private Function ReadPolygons(file As String) As List(Of KeyValuePair(Of Integer, Geometry))
        Dim result As New List(Of KeyValuePair(Of Integer, Geometry))
        For Each item In ReadParts(file)
            Dim shape As Geometry = Nothing
            For Each ring In item.Value
                If ring.Length < 3 Then Continue For
                If Not ring(0).Equals2D(ring(ring.Length - 1)) Then ring = ring.Concat({ring(0).Copy()}).ToArray()
                If ring.Length < 4 Then Continue For
                Dim piece As Geometry = Factory.CreatePolygon(ring).Buffer(0)
                shape = If(shape Is Nothing, piece, shape.SymmetricDifference(piece))
            Next
            If shape IsNot Nothing AndAlso Not shape.IsEmpty Then result.Add(New KeyValuePair(Of Integer, Geometry)(item.Key, shape))
        Next
        Return result
    End Function

    ''' <summary>
    ''' Writes each shape as one record under its id (a running number when the id is below 0): the rings of
    ''' polygons (shells clockwise, holes counter-clockwise) or the paths of lines as its parts. Returns the
    ''' number of records.
    ''' </summary>
    Private Function WriteShapes(file As String, shapes As IEnumerable(Of KeyValuePair(Of Integer, Geometry))) As Integer
        Dim count As Integer = 0
        Using w As New StreamWriter(file, False)
            ' A shape without a source id is written as one record per polygon or line.
            Dim records = shapes.SelectMany(Function(kv) If(kv.Key >= 0, {kv}, Enumerable.Range(0, kv.Value.NumGeometries) _
                .Select(Function(i) New KeyValuePair(Of Integer, Geometry)(-1, kv.Value.GetGeometryN(i)))))
            For Each item In records
                If item.Value Is Nothing OrElse item.Value.IsEmpty Then Continue For
                count += 1
                Dim id = If(item.Key >= 0, item.Key, count)
                Dim parts As New List(Of Coordinate())
                For i = 0 To item.Value.NumGeometries - 1
                    Dim g = item.Value.GetGeometryN(i).Copy()
                    If TypeOf g Is Polygon Then
                        g.Normalize()
                        Dim p = CType(g, Polygon)
                        parts.Add(p.Shell.Coordinates)
                        For Each hole In p.Holes : parts.Add(hole.Coordinates) : Next
                    ElseIf Not g.IsEmpty Then
                        parts.Add(g.Coordinates)
                    End If
                Next
                For part = 0 To parts.Count - 1
                    For Each c In parts(part)
                        w.WriteLine(String.Format(Inv, "{0} {1} {2:R} {3:R}", id, part, c.X, c.Y))
                    Next
                Next
            Next
        End Using
        Return count
    End Function

#End Region

#Region "Switches"

    ''' <summary>
    ''' Thiessen polygons of the points, clipped to their extent grown by dBuffer; the cells of points that
    ''' share an id are merged. (The point density value is not needed here.)
    ''' </summary>
    Private Function Thiessen(inFile As String, outFile As String, dBuffer As Double) As Integer
        Dim owners As New Dictionary(Of Coordinate, Integer)
        For Each item In ReadParts(inFile)
            For Each pts In item.Value
                For Each c In pts
                    If Not owners.ContainsKey(c) Then owners.Add(c, item.Key)
                Next
            Next
        Next
        Dim builder As New VoronoiDiagramBuilder()
        builder.SetSites(owners.Keys.ToList())
        Dim clip = New Envelope(owners.Keys)
        clip.ExpandBy(Math.Max(dBuffer, 0))
        builder.ClipEnvelope = clip
        Dim diagram = builder.GetDiagram(Factory)
        Dim cells As New SortedDictionary(Of Integer, List(Of Geometry))
        For i = 0 To diagram.NumGeometries - 1
            Dim cell = diagram.GetGeometryN(i)
            Dim site = CType(cell.UserData, Coordinate)
            Dim id = owners(site)
            If Not cells.ContainsKey(id) Then cells.Add(id, New List(Of Geometry))
            cells(id).Add(cell)
        Next
        Return WriteShapes(outFile, cells.Select(Function(kv) New KeyValuePair(Of Integer, Geometry)(kv.Key, UnaryUnionOp.Union(kv.Value))))
    End Function

    ''' <summary>
    ''' Merges polygons closer than dAggTol: the union of the polygons grown by half the tolerance, shrunk
    ''' back by the same amount (mitred, so corners stay). (The point density value is not needed here.)
    ''' </summary>
    Private Function Aggregate(inFile As String, outFile As String, dAggTol As Double) As Integer
        Dim shapes = ReadPolygons(inFile).Select(Function(kv) kv.Value).ToList()
        Dim params As New NetTopologySuite.Operation.Buffer.BufferParameters() With {
            .JoinStyle = NetTopologySuite.Operation.Buffer.JoinStyle.Mitre, .MitreLimit = 10}
        Dim merged = UnaryUnionOp.Union(shapes.Select(Function(g) g.Buffer(dAggTol / 2, params)).ToList())
        merged = merged.Buffer(-dAggTol / 2, params)
        Return WriteShapes(outFile, {New KeyValuePair(Of Integer, Geometry)(-1, merged)})
    End Function

    ''' <summary>
    ''' Centerlines of each polygon: the Voronoi edges of its boundary points (densified to dSpacing) that lie
    ''' inside it where the width (twice the distance to the boundary) is between dMin and dMax (0: no upper
    ''' bound), merged into lines.
    ''' </summary>
    Private Function Centerlines(inFile As String, outFile As String, dSpacing As Double, dMin As Double, dMax As Double) As Integer
        Dim result As New List(Of KeyValuePair(Of Integer, Geometry))
        For Each item In ReadPolygons(inFile)
            Dim shape = item.Value
            Dim sites = If(dSpacing > 0, NetTopologySuite.Densify.Densifier.Densify(shape, dSpacing), shape).Coordinates
            Dim builder As New VoronoiDiagramBuilder()
            builder.SetSites(sites.Distinct().ToList())
            ' The unclipped cells: clipping them to an envelope can fail on the many cocircular points of
            ' straight densified boundaries, and the edges outside the polygon are dropped below anyway.
            Dim edges = Factory.BuildGeometry(builder.GetSubdivision().GetVoronoiCellPolygons(Factory))
            Dim inside = NetTopologySuite.Geometries.Prepared.PreparedGeometryFactory.Prepare(shape)
            Dim boundary = shape.Boundary
            Dim seen As New HashSet(Of LineSegment)
            Dim merger As New LineMerger()
            For i = 0 To edges.NumGeometries - 1
                Dim ring = edges.GetGeometryN(i).Coordinates
                For j = 0 To ring.Length - 2
                    Dim seg As New LineSegment(ring(j), ring(j + 1))
                    seg.Normalize()
                    If seg.Length = 0 OrElse Not seen.Add(seg) Then Continue For
                    Dim line = seg.ToGeometry(Factory)
                    If Not inside.Contains(line) Then Continue For
                    Dim width = 2 * boundary.Distance(Factory.CreatePoint(seg.MidPoint))
                    If width < dMin OrElse (dMax > 0 AndAlso width > dMax) Then Continue For
                    merger.Add(line)
                Next
            Next
            Dim merged = merger.GetMergedLineStrings()
            If merged.Count > 0 Then result.Add(New KeyValuePair(Of Integer, Geometry)(item.Key, Factory.BuildGeometry(merged)))
        Next
        Return WriteShapes(outFile, result)
    End Function

    ''' <summary>
    ''' Polygons enclosed by the arcs, after noding them; a tolerance above 0 first snaps the vertices to a grid
    ''' of that size so that ends closer than it meet.
    ''' </summary>
    Private Function PolysFromArcs(inFile As String, outFile As String, dTol As Double) As Integer
        Dim lines As New List(Of Geometry)
        For Each item In ReadParts(inFile)
            For Each pts In item.Value
                If pts.Length >= 2 Then lines.Add(Factory.CreateLineString(pts))
            Next
        Next
        Dim all As Geometry = Factory.BuildGeometry(lines)
        If dTol > 0 Then
            all = NetTopologySuite.Precision.GeometryPrecisionReducer.Reduce(all, New PrecisionModel(1 / dTol))
        End If
        Dim polygonizer As New Polygonizer()
        polygonizer.Add(UnaryUnionOp.Union(all))
        Return WriteShapes(outFile, polygonizer.GetPolygons().Select(Function(p) New KeyValuePair(Of Integer, Geometry)(-1, p)))
    End Function

    ''' <summary>
    ''' The holes of the union of all polygons that are narrower than dFuzzy (every hole when dFuzzy is 0):
    ''' a hole is narrow when shrinking it by half of dFuzzy leaves nothing.
    ''' </summary>
    Private Function Gaps(inFile As String, outFile As String, dFuzzy As Double) As Integer
        Dim merged = UnaryUnionOp.Union(ReadPolygons(inFile).Select(Function(kv) kv.Value).ToList())
        Dim holes As New List(Of KeyValuePair(Of Integer, Geometry))
        For i = 0 To merged.NumGeometries - 1
            Dim p = TryCast(merged.GetGeometryN(i), Polygon)
            If p Is Nothing Then Continue For
            For Each hole In p.Holes
                Dim gap = Factory.CreatePolygon(hole.Coordinates)
                If dFuzzy <= 0 OrElse gap.Buffer(-dFuzzy / 2).IsEmpty Then holes.Add(New KeyValuePair(Of Integer, Geometry)(-1, gap))
            Next
        Next
        Return WriteShapes(outFile, holes)
    End Function

#End Region

End Module
