Imports IOPath = System.IO.Path
Imports System.IO
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports GeoWizardsInterop
Imports GeoTools.EmbeddedResources
Imports Xunit

''' <summary>
''' The core's jobs, called directly (behind the licence gates, which stay shut here) on small
''' shapefiles written to a temp folder.
''' </summary>
Public Class CoreTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance of the class for each test, so every test gets its own uniquely
    ''' named folder, which Dispose removes with all its shapefiles.
    ''' </summary>
    Private ReadOnly m_sFolder As String = IOPath.Combine(IOPath.GetTempPath(), "coretests_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly m_pCore As New ETGW_CoreClass
    Private ReadOnly m_pWizards As New WGTEGeneralFRClass
    ''' <summary>
    ''' Receives the error text of the core calls it is passed to; the tests show it as the
    ''' assertion message and check it for a field name or "exists".
    ''' </summary>
    Private m_sError As String = ""

    Public Sub New()
        Directory.CreateDirectory(m_sFolder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(m_sFolder, True)
    End Sub

    ' ---- helpers ----

    Private Function NewClass(sName As String, geometryType As esriGeometryType, bZ As Boolean, bM As Boolean, ParamArray sFields() As String) As IFeatureClass
        ' The shapefile goes into this test's folder; each field spec such as "NAME:S" is passed
        ' on unchanged.
        Return NewShapefile(m_sFolder, sName, geometryType, bZ, bM, sFields)
    End Function

    Private Function Workspace() As IFeatureWorkspace
        ' Opens the test folder as a shapefile workspace, where each feature class is one .shp
        ' file named as the class.
        Return CType(New ShapefileWorkspaceFactory().OpenFromFile(m_sFolder, 0), IFeatureWorkspace)
    End Function

    Private Function OutPath(sName As String) As String
        Return IOPath.Combine(m_sFolder, sName & ".shp")
    End Function

    ''' <summary>Adds a feature; values go to the attribute fields in order.</summary>
    Private Shared Sub Add(pFC As IFeatureClass, pShape As IGeometry, ParamArray oValues() As Object)
        Dim pCursor As IFeatureCursor = pFC.Insert(True)
        Dim pBuffer As IFeatureBuffer = pFC.CreateFeatureBuffer()
        pBuffer.Shape = pShape
        For i As Integer = 0 To oValues.Length - 1
            ' The first value goes to field index 2, which relies on the shapefile's object id and
            ' shape fields coming first at 0 and 1, as shapefile classes lay them out.
            pBuffer.Value(i + 2) = oValues(i)
        Next
        pCursor.InsertFeature(pBuffer)
        ' Flushing pushes the buffered insert out so that a later Search in the same test sees the
        ' feature.
        pCursor.Flush()
    End Sub

    Private Shared Function Pt(x As Double, y As Double, Optional z As Double = Double.NaN, Optional m As Double = Double.NaN) As IPoint
        Dim pPoint As IPoint = New Point
        ' Z and M awareness follows from whether a value was given, NaN standing for none; for
        ' example, Pt(1, 4, m:=0) is M aware but not Z aware.
        CType(pPoint, IZAware).ZAware = Not Double.IsNaN(z)
        CType(pPoint, IMAware).MAware = Not Double.IsNaN(m)
        pPoint.PutCoords(x, y)
        If Not Double.IsNaN(z) Then pPoint.Z = z
        If Not Double.IsNaN(m) Then pPoint.M = m
        Return pPoint
    End Function

    ''' <summary>A polyline or polygon through the points, Z/M aware as its first point.</summary>
    Private Shared Function Shape(pShape As IPointCollection, ParamArray pPoints() As IPoint) As IGeometry
        ' Awareness is copied from the first point only, so callers pass points that are all Z and
        ' M aware alike.
        CType(pShape, IZAware).ZAware = CType(pPoints(0), IZAware).ZAware
        CType(pShape, IMAware).MAware = CType(pPoints(0), IMAware).MAware
        For Each pPoint As IPoint In pPoints
            pShape.AddPoint(pPoint)
        Next
        ' Close adds the segment back to the start; the four corners (0,0), (0,2), (2,2) and (2,0)
        ' thus give a closed 2 by 2 square of area 4.
        If TypeOf pShape Is IPolygon Then CType(pShape, IPolygon).Close()
        Return CType(pShape, IGeometry)
    End Function

    Private Shared Function Features(pFC As IFeatureClass) As List(Of IFeature)
        Dim pList As New List(Of IFeature)
        ' A non-recycling cursor hands out a separate IFeature each time, so the features kept in
        ' the list stay distinct. The tests index them in the order they were inserted.
        Dim pCursor As IFeatureCursor = pFC.Search(Nothing, False)
        Dim pFeature As IFeature = pCursor.NextFeature
        Do Until pFeature Is Nothing
            pList.Add(pFeature)
            pFeature = pCursor.NextFeature
        Loop
        Return pList
    End Function

    Private Shared Function Value(pFeature As IFeature, sField As String) As Object
        ' FindField gives -1 for a missing field, so this helper is used only on fields the test
        ' expects to exist.
        Return pFeature.Value(CType(pFeature.Class, IFeatureClass).FindField(sField))
    End Function

    Private Shared Function MapWith(ParamArray pClasses() As IFeatureClass) As IMap
        Dim pMap As IMap = New Map
        For Each pFC As IFeatureClass In pClasses
            Dim pLayer As IFeatureLayer = New FeatureLayer
            pLayer.FeatureClass = pFC
            ' The layer is named after its dataset, so that the wizard calls, which take a layer
            ' name such as "parcels", find it in the map.
            pLayer.Name = CType(pFC, IDataset).Name
            pMap.AddLayer(CType(pLayer, ILayer))
        Next
        Return pMap
    End Function

    ' ---- one test per job ----

    <Fact>
    Public Sub BatchDropZMCopiesEachLayerWithoutZM()
        Dim pRoads = NewClass("roads", esriGeometryType.esriGeometryPolyline, True, True, "NAME:S")
        Add(pRoads, Shape(New Polyline, Pt(0, 0, 5, 1), Pt(3, 4, 6, 2)), "A1")
        Dim sOut = IOPath.Combine(m_sFolder, "out")
        Directory.CreateDirectory(sOut)

        ' The array holds a Nothing entry as well, and the call must still succeed. The copy is
        ' then named as the class plus the "_2d" suffix.
        Assert.True(m_pCore.BatchDropZM(New IFeatureClass() {pRoads, Nothing}, sOut, "_2d", m_sError), m_sError)

        Dim pCopy = CType(New ShapefileWorkspaceFactory().OpenFromFile(sOut, 0), IFeatureWorkspace).OpenFeatureClass("roads_2d")
        Dim pFeature = Features(pCopy).Single()
        Assert.Equal("A1", Value(pFeature, "NAME"))
        Assert.Equal(esriGeometryType.esriGeometryPolyline, pCopy.ShapeType)
        Assert.False(CType(pFeature.Shape, IZAware).ZAware)
        Assert.False(CType(pFeature.Shape, IMAware).MAware)
        ' The length is 5, the planar distance from (0,0) to (3,4), so the Z values 5 and 6 play
        ' no part.
        Assert.Equal(5.0, CType(pFeature.Shape, IPolyline).Length, 6)
    End Sub

    <Fact>
    Public Sub ZMToPlainCopiesTheLayerWithoutZMAndTheHiddenField()
        Dim pParcels = NewClass("parcels", esriGeometryType.esriGeometryPolygon, True, False, "OWNER:S", "HIDE:I")
        Add(pParcels, Shape(New Polygon, Pt(0, 0, 1), Pt(0, 2, 1), Pt(2, 2, 1), Pt(2, 0, 1)), "Ann", 7)
        Dim sReturn = ""

        ' "HIDE" names the field that must not reach the output, checked below with FindField
        ' returning -1. The output keeps the polygon type and the area of 4.
        Assert.True(m_pWizards.ET_PolygonZMToPointRun("parcels", OutPath("plain"), "HIDE", "#", MapWith(pParcels), sReturn), sReturn)

        Dim pPlain = Workspace().OpenFeatureClass("plain")
        Assert.Equal(esriGeometryType.esriGeometryPolygon, pPlain.ShapeType)
        Assert.Equal(-1, pPlain.FindField("HIDE"))
        Dim pFeature = Features(pPlain).Single()
        Assert.Equal("Ann", Value(pFeature, "OWNER"))
        Assert.False(CType(pFeature.Shape, IZAware).ZAware)
        Assert.Equal(4.0, CType(pFeature.Shape, IArea).Area, 6)
    End Sub

    <Fact>
    Public Sub PointToPolylineZMBuildsOneLinePerIdWithZMLengthAndText()
        Dim pPoints = NewClass("pts", esriGeometryType.esriGeometryPoint, False, False, "ROUTE:I", "ELEV:D", "MEAS:D", "LABEL:S")
        ' Route 1 is (0,0) then (3,4), and route 2 is (5,5) then (8,5), with the points of each
        ' route inserted in that order.
        Add(pPoints, Pt(0, 0), 1, 10.0, 0.0, "first")
        Add(pPoints, Pt(5, 5), 2, 30.0, 0.0, "other")
        Add(pPoints, Pt(3, 4), 1, 11.0, 5.0, "second")
        Add(pPoints, Pt(8, 5), 2, 31.0, 3.0, "")

        ' As the tool passes them: its ZM code and the two fields joined by its separator.
        Dim pLines = m_pCore.PointToPolylineZM(pPoints, OutPath("routes"), "ROUTE", True, "LEN", "ELEV" & GetString(45876) & "MEAS", GetString(90717), "LABEL", m_sError)

        Assert.True(pLines IsNot Nothing, m_sError)
        Dim pFeatures = Features(pLines)
        Assert.Equal(2, pFeatures.Count)
        Assert.Equal(1, CInt(Value(pFeatures(0), "ROUTE")))
        Assert.Equal("first", Value(pFeatures(0), "LABEL"))
        ' LEN is the 2D length of route 1, 5 for the 3-4-5 segment from (0,0) to (3,4).
        Assert.Equal(5.0, CDbl(Value(pFeatures(0), "LEN")), 6)
        Dim pVertices = CType(pFeatures(0).Shape, IPointCollection)
        Assert.Equal(2, pVertices.PointCount)
        ' The second vertex of route 1 takes ELEV 11 as Z and MEAS 5 as M from the "second" point.
        Assert.Equal(11.0, pVertices.Point(1).Z, 6)
        Assert.Equal(5.0, pVertices.Point(1).M, 6)

        ' The layer's query leaves the other routes out.
        Dim pQueried = m_pCore.PointToPolylineZM(pPoints, OutPath("queried"), "ROUTE", False, "", "", "x", "", m_sError, New QueryFilter With {.WhereClause = "ROUTE = 2"})
        ' The where clause passes only the points of route 2, so only one line is built.
        Assert.Equal(2, CInt(Value(Features(pQueried).Single(), "ROUTE")))
    End Sub

    <Fact>
    Public Sub PointToPolygonZMBuildsOnePolygonPerCaseWithTranslatedZ()
        Dim pPoints = NewClass("corners", esriGeometryType.esriGeometryPoint, False, False, "BLOCK:I", "HEIGHT:D", "ELEV:D", "MEAS:D", "BASE:D")
        ' Block 1 is the triangle (0,0), (0,2), (2,2), with area 2 × 2 / 2 = 2. Block 2 has a
        ' single point.
        Add(pPoints, Pt(0, 0), 1, 12.0, 100.0, 1.0, 90.0)
        Add(pPoints, Pt(0, 2), 1, 12.0, 102.0, 2.0, 90.0)
        Add(pPoints, Pt(2, 2), 1, 12.0, 104.0, 3.0, 90.0)
        Add(pPoints, Pt(5, 5), 2, 20.0, 0.0, 0.0, 0.0)

        Dim pPolygons = m_pCore.PointToPolygonZM(pPoints, OutPath("blocks"), "HEIGHT", True, "BASE", "ELEV" & GetString(45876) & "MEAS", GetString(90717), "BLOCK", m_sError)

        Assert.True(pPolygons IsNot Nothing, m_sError)
        ' Block 2 has one point only, which makes no ring.
        Dim pFeature = Features(pPolygons).Single()
        Assert.Equal(12.0, CDbl(Value(pFeature, "HEIGHT")), 6)
        Assert.Equal(1, CInt(Value(pFeature, "BLOCK")))
        ' Abs keeps the check independent of the direction the ring is stored in.
        Assert.Equal(2.0, Math.Abs(CType(pFeature.Shape, IArea).Area), 6)
        Dim pVertices = CType(pFeature.Shape, IPointCollection)
        ' Some vertex carries Z 12 from the HEIGHT field, and some vertex carries M 3 from MEAS of
        ' the third point.
        Assert.Contains(12.0, Enumerable.Range(0, pVertices.PointCount).Select(Function(i) pVertices.Point(i).Z))
        Assert.Contains(3.0, Enumerable.Range(0, pVertices.PointCount).Select(Function(i) pVertices.Point(i).M))

        ' The layer's query takes block 2 alone, whose one point makes no ring.
        Dim pQueried = m_pCore.PointToPolygonZM(pPoints, OutPath("queried"), "HEIGHT", False, "", "", "x", "BLOCK", m_sError, New QueryFilter With {.WhereClause = "BLOCK = 2"})
        ' The output class is still created for the filtered run; it is only empty.
        Assert.Empty(Features(pQueried))
    End Sub

    <Fact>
    Public Sub MeasurePointsMeasuresOnTheNearestLineWithinTheDistance()
        Dim pLines = NewClass("lines", esriGeometryType.esriGeometryPolyline, True, True)
        ' The first line lies along y = 10, 6 away from the station at (1,4). The second runs up x
        ' = 0 from M 100 to M 200, only 1 away, so only the second is within the search distance
        ' of 5.
        Add(pLines, Shape(New Polyline, Pt(0, 10, 0, 0), Pt(10, 10, 0, 10)))
        Add(pLines, Shape(New Polyline, Pt(0, 0, 0, 100), Pt(0, 10, 20, 200)))
        Dim pPoints = NewClass("stations", esriGeometryType.esriGeometryPoint, False, True, "NAME:S")
        Add(pPoints, Pt(1, 4, m:=0), "near")
        ' The point at (50,50) is far from both lines, so it is left out of the output.
        Add(pPoints, Pt(50, 50, m:=0), "far")

        Dim pOut = m_pCore.MeasurePoints(pPoints, pLines, OutPath("measured"), 5, Nothing, m_sError)

        Assert.True(pOut IsNot Nothing, m_sError)
        Dim pFeature = Features(pOut).Single()
        Assert.Equal("near", Value(pFeature, "NAME"))
        ' Shapefile object ids start at 0, so the second line added has id 1.
        Assert.Equal(1, CInt(Value(pFeature, "LINE_OID")))
        Assert.Equal(4.0, CDbl(Value(pFeature, "MEAS_DIST")), 6)
        Assert.Equal(10.0, CDbl(Value(pFeature, "LINE_LEN")), 6)
        ' The projection (0,4) lies 4 along the 10-long line, so M = 100 + 4/10 × (200 − 100) =
        ' 140. ANGLE 90 matches the line running straight up.
        Assert.Equal(140.0, CDbl(Value(pFeature, "M_VALUE")), 6)
        Assert.Equal(90.0, CDbl(Value(pFeature, "ANGLE")), 6)
        ' This run writes no Z_VALUE field.
        Assert.Equal(-1, pOut.FindField("Z_VALUE"))
    End Sub

    <Fact>
    Public Sub SplitPolylineBasicCutsWhereLinesCross()
        Dim pLines = NewClass("net", esriGeometryType.esriGeometryPolyline, False, False, "KIND:S")
        Add(pLines, Shape(New Polyline, Pt(0, 0), Pt(10, 0)), "a")
        Add(pLines, Shape(New Polyline, Pt(4, -5), Pt(4, 5)), "b")

        Dim pOut = m_pCore.SplitPolylineBasic(pLines, OutPath("split"), "INTERSECTION", 0, m_sError)

        Assert.True(pOut IsNot Nothing, m_sError)
        Dim pPieces = Features(pOut)
        ' The lines cross at (4,0): "a" splits into pieces 4 and 6 long, and "b" into two pieces 5
        ' long, giving 4 pieces.
        Assert.Equal(4, pPieces.Count)
        ' MY_OID holds the source feature's object id, 0 for the first feature, "a".
        Dim pOfA = pPieces.Where(Function(f) CInt(Value(f, "MY_OID")) = 0).ToList()
        Assert.Equal({4.0, 6.0}, pOfA.Select(Function(f) Math.Round(CType(f.Shape, IPolyline).Length, 6)).OrderBy(Function(d) d))
        Assert.All(pOfA, Sub(f) Assert.Equal("a", Value(f, "KIND")))
    End Sub

    <Theory>
    <InlineData("VERTEX", 0, 3)>
    <InlineData("END", 1, 2)>
    <InlineData("NO_SNAP", 1, 1)>
    Public Sub SplitPolylineBasicCutsByTheSnapType(sSnapType As String, dRadius As Double, lPiecesOfFirst As Integer)
        Dim pLines = NewClass("net", esriGeometryType.esriGeometryPolyline, False, False)
        Add(pLines, Shape(New Polyline, Pt(0, 0), Pt(4, 0), Pt(8, 0), Pt(12, 0)))
        ' The second line starts at (6,0.5), 0.5 above the first line, and never crosses it. With
        ' VERTEX and radius 0, the first line is cut at its inner vertices 4 and 8 into 3 pieces.
        ' With END and radius 1, it is cut once at the near end into 2 pieces. NO_SNAP leaves it
        ' whole.
        Add(pLines, Shape(New Polyline, Pt(6, 0.5), Pt(6, 9)))

        Dim pOut = m_pCore.SplitPolylineBasic(pLines, OutPath("split"), sSnapType, dRadius, m_sError)

        Assert.True(pOut IsNot Nothing, m_sError)
        Assert.Equal(lPiecesOfFirst, Features(pOut).Where(Function(f) CInt(Value(f, "MY_OID")) = 0).Count())
    End Sub

    <Theory>
    <InlineData("", 3)>
    <InlineData("ET4_1", 1)>
    <InlineData("ET4_2", 2)>
    <InlineData("ET4_3", 2)>
    Public Sub FeaturesToEHPolygonWritesHullsByMode(sMode As String, lExpected As Integer)
        Dim pShapes = NewClass("shapes", esriGeometryType.esriGeometryPolyline, False, False, "NAME:S")
        ' "big" and "overlapping" have overlapping extents while "apart" lies far off. The default
        ' mode gives one hull each, ET4_1 a single hull, and ET4_2 and ET4_3 two hulls.
        Add(pShapes, Shape(New Polyline, Pt(0, 0), Pt(4, 0), Pt(4, 4)), "big")
        Add(pShapes, Shape(New Polyline, Pt(3, 1), Pt(6, 1), Pt(6, 3)), "overlapping")
        Add(pShapes, Shape(New Polyline, Pt(20, 0), Pt(21, 0), Pt(21, 1)), "apart")
        Dim sCallback = ""

        Assert.True(m_pWizards.ET_FeaturesToEHPolygonRun("shapes", OutPath("hulls"), "", sMode, "", MapWith(pShapes), sCallback), sCallback)

        Dim pHulls = Features(Workspace().OpenFeatureClass("hulls"))
        Assert.Equal(lExpected, pHulls.Count)
        ' The first hull is the triangle (0,0), (4,0), (4,4), with area 4 × 4 / 2 = 8.
        If sMode = "" Then Assert.Equal(8.0, Math.Abs(CType(pHulls(0).Shape, IArea).Area), 6)
        If sMode = "ET4_1" Then Assert.True(Math.Abs(CType(pHulls(0).Shape, IArea).Area) > 8)
    End Sub

    <Fact>
    Public Sub FixGeometryRepairsSelfIntersectingShapes()
        Dim pAreas = NewClass("areas", esriGeometryType.esriGeometryPolygon, False, False, "NAME:S")
        ' Taken in this order, the corners make the edges cross at (1,1), which gives a
        ' self-intersecting bowtie.
        Add(pAreas, Shape(New Polygon, Pt(0, 0), Pt(2, 2), Pt(2, 0), Pt(0, 2)), "bowtie")
        Add(pAreas, Shape(New Polygon, Pt(5, 5), Pt(5, 6), Pt(6, 6), Pt(6, 5)), "fine")
        Add(pAreas, Nothing, "empty")
        Dim sCallback = ""

        Assert.True(m_pWizards.ET_FixGeometryRun("areas", OutPath("fixed"), "", MapWith(pAreas), sCallback), sCallback)

        ' The bowtie is the one shape repaired, and the feature with no shape is the one left out.
        ' Only the repaired shape and "fine" remain.
        Assert.Equal("1 shape(s) repaired, 1 left out.", sCallback)
        Dim pFixed = Features(Workspace().OpenFeatureClass("fixed"))
        Assert.Equal(2, pFixed.Count)
        Assert.True(CType(pFixed(0).Shape, ITopologicalOperator).IsSimple)
        Assert.Equal("fine", Value(pFixed(1), "NAME"))
    End Sub

    ' ---- licence and error paths ----

    <Fact>
    Public Sub LicenceMembersStayShutWithoutAKey()
        Dim sPath = "", sInfo = ""
        ' Without a key, each licence member reports the shut state: 0 here, False with an
        ' explanatory text in sInfo, and False on release.
        Assert.Equal(0, m_pCore.ET_Torbi(552988))
        Assert.False(m_pWizards.IsLicensed(sPath, sInfo))
        Assert.NotEqual("", sInfo)
        Assert.False(m_pWizards.ETFReleaseLicense())
    End Sub

    <Fact>
    Public Sub MissingFieldFailsWithTheFieldNamed()
        Dim pPoints = NewClass("pts", esriGeometryType.esriGeometryPoint, False, False, "ROUTE:I")
        Add(pPoints, Pt(0, 0), 1)

        Assert.Null(m_pCore.PointToPolylineZM(pPoints, OutPath("routes"), "NOPE", False, "", "", "x", "", m_sError))
        Assert.Contains("NOPE", m_sError)
        ' A failing call returns Nothing and leaves no output shapefile behind.
        Assert.False(File.Exists(OutPath("routes")))
    End Sub

    <Fact>
    Public Sub ExistingOutputFails()
        Dim pLines = NewClass("net", esriGeometryType.esriGeometryPolyline, False, False)
        Add(pLines, Shape(New Polyline, Pt(0, 0), Pt(1, 0)))
        ' This point class occupies the output name before the split runs.
        NewClass("taken", esriGeometryType.esriGeometryPoint, False, False, "A:I")

        Assert.Null(m_pCore.SplitPolylineBasic(pLines, OutPath("taken"), "NO_SNAP", 0, m_sError))
        Assert.Contains("exists", m_sError)
        ' The existing class is still the point class, so the failing call did not replace it.
        Assert.Equal(esriGeometryType.esriGeometryPoint, Workspace().OpenFeatureClass("taken").ShapeType)
    End Sub

    <Theory>
    <InlineData("AlviLor.ET_GPPointToPolygonZM", "{pts}|{out}|ID|Z|#|#|#|#|#")>
    <InlineData("AlviLor.ET_GPPointToPolylineZM", "{pts}|{out}|ID|Z|#|#|#|#|#")>
    <InlineData("AlviLor.ET_GPMeasurePoints", "{pts}|{lines}|{out}|5|#")>
    <InlineData("AlviLor.ET_GPSplitPolylinesBasic", "{lines}|{out}|NO_SNAP|1")>
    Public Sub ToolStopsAtAnExistingOutputWhenOverwriteIsOff(sTool As String, sValues As String)
        Dim pPoints = NewClass("pts", esriGeometryType.esriGeometryPoint, False, False, "ID:I")
        Add(pPoints, Pt(0, 0), 1)
        Dim pLines = NewClass("lines", esriGeometryType.esriGeometryPolyline, True, True)
        Add(pLines, Shape(New Polyline, Pt(0, 0, 0, 0), Pt(1, 0, 0, 1)))
        NewClass("taken", esriGeometryType.esriGeometryPoint, False, False, "A:I")
        ' The tool class is looked up by name in the assembly that holds ETGW_CoreClass.
        Dim pTool = CType(Activator.CreateInstance(GetType(ETGW_CoreClass).Assembly.GetType(sTool)), ESRI.ArcGIS.Geoprocessing.IGPFunction)
        Dim pParameters = pTool.ParameterInfo
        ' The placeholders become shapefile paths in the test folder. Each "|"-separated value
        ' goes to the parameter at the same position, and "#" leaves that parameter as it is.
        Dim sParts() As String = sValues.Replace("{pts}", OutPath("pts")).Replace("{lines}", OutPath("lines")).Replace("{out}", OutPath("taken")).Split("|"c)
        For i As Integer = 0 To sParts.Length - 1
            If sParts(i) <> "#" Then CType(pParameters.Element(i), ESRI.ArcGIS.Geoprocessing.IGPParameter).Value.SetAsText(sParts(i))
        Next
        Dim pMessages As IGPMessages = New GPMessages

        ' Going on would reach the licence message, whose box keeps Execute from returning.
        Assert.True(Threading.Tasks.Task.Run(Sub() pTool.Execute(pParameters, New ESRI.ArcGIS.esriSystem.CancelTracker, New ESRI.ArcGIS.Geoprocessing.GPEnvironmentManager, pMessages)).Wait(10000))
        ' The single error message is the only output, and the point class under the output name
        ' is left unchanged.
        Assert.Equal(1, pMessages.Count)
        Assert.True(pMessages.GetMessage(0).IsError())
        Assert.Equal(esriGeometryType.esriGeometryPoint, Workspace().OpenFeatureClass("taken").ShapeType)
    End Sub

    <Fact>
    Public Sub EmptyInputFails()
        ' The class gets no features at all.
        Dim pEmpty = NewClass("empty", esriGeometryType.esriGeometryPolygon, True, False)
        Dim sCallback = ""

        Assert.False(m_pWizards.ET_FeaturesToEHPolygonRun("empty", OutPath("hulls"), "", "", "", MapWith(pEmpty), sCallback))
        Assert.Contains("no features", sCallback)
        ' The failed run writes no hulls shapefile.
        Assert.False(File.Exists(OutPath("hulls")))
    End Sub

End Class
