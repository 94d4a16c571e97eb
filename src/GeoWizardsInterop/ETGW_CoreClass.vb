Option Strict Off
Option Explicit On

Imports System.IO
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports GeoTools

Namespace GeoWizardsInterop
''' <summary>
''' The core that the five geoprocessing tools call. The work members check no licence: the
''' tools' own gates run before them. A failure returns Nothing or False, with the reason in the
''' last (ByRef) argument.
''' </summary>
Partial Public Class ETGW_CoreClass

    ''' <summary>
    ''' Licence query of the tools: 101 only for the tools' code when the SecondIndexes gate holds
    ''' after the GeoHelpers filler has run; otherwise 0.
    ''' </summary>
    Public Function ET_Torbi(ByVal lCode As Integer) As Integer
        If lCode <> 552988 Then Return 0
        GeoHelpers.FillValue()
        If 2 * RegistryNative.SecondIndexes(5) + RegistryNative.SecondIndexes(2) + RegistryNative.SecondIndexes(9) = 10 Then Return 101
        Return 0
    End Function

    ''' <summary>
    ''' For each feature class in the array (Nothing entries are skipped), a copy named
    ''' input name + suffix in the output workspace, with Z and M dropped.
    ''' </summary>
    Public Function BatchDropZM(ByVal layers As System.Array, ByVal sOutWorkspace As String, ByVal sSuffix As String, ByRef sError As String) As Boolean
        Try
            Dim lCopied As Integer = 0
            For Each oLayer As Object In layers
                Dim pInFC As IFeatureClass = TryCast(oLayer, IFeatureClass)
                If pInFC Is Nothing Then Continue For
                Dim sOutPath As String = System.IO.Path.Combine(sOutWorkspace, CType(pInFC, IDataset).Name & sSuffix)
                If CopyWithoutZM(pInFC, sOutPath, "", sError) Is Nothing Then Return False
                lCopied += 1
            Next
            If lCopied = 0 Then
                sError = "No input feature class was given."
                Return False
            End If
            Return True
        Catch ex As Exception
            sError = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' One polyline per value of sIdField through its points in OID order. Z and/or M come from the
    ''' field(s) in sZMFields as sZMType says; with bStats the length goes into sLengthField. The
    ''' first point's id and text values are carried to the line. Only the points that pFilter
    ''' takes (the layer's selection or query) are used, when it is given.
    ''' </summary>
    Public Function PointToPolylineZM(ByVal pPoints As IFeatureClass, ByVal sOutFC As String, ByVal sIdField As String, ByVal bStats As Boolean, ByVal sLengthField As String, ByVal sZMFields As String, ByVal sZMType As String, ByVal sTextField As String, ByRef sError As String, Optional ByVal pFilter As IQueryFilter = Nothing) As IFeatureClass
        Try
            If Not CheckInput(pPoints, sError) Then Return Nothing
            Dim lIdField As Integer = RequiredField(pPoints, sIdField, sError)
            If lIdField < 0 Then Return Nothing
            Dim pFields As New List(Of IField) From {CloneField(pPoints.Fields.Field(lIdField))}
            If sTextField <> "" Then
                Dim lTextField As Integer = RequiredField(pPoints, sTextField, sError)
                If lTextField < 0 Then Return Nothing
                pFields.Add(CloneField(pPoints.Fields.Field(lTextField)))
            End If
            If bStats Then
                If sLengthField = "" Then
                    sError = "No length field was given."
                    Return Nothing
                End If
                pFields.Add(NewField(sLengthField, esriFieldType.esriFieldTypeDouble))
            End If
            Dim lZField, lMField As Integer
            If Not ZMFieldIndexes(pPoints, sZMFields, sZMType, lZField, lMField, sError) Then Return Nothing

            Dim pOutFC As IFeatureClass = CreateOutput(sOutFC, esriGeometryType.esriGeometryPolyline, lZField >= 0, lMField >= 0, SpatialReferenceOf(pPoints), pFields, sError)
            If pOutFC Is Nothing Then Return Nothing
            Dim pCursor As IFeatureCursor = pOutFC.Insert(True)
            For Each pGroup As List(Of IFeature) In GroupFeatures(pPoints, lIdField, pFilter)
                ' A line needs two points.
                If pGroup.Count < 2 Then Continue For
                Dim pLine As IPointCollection = NewShape(New Polyline, lZField >= 0, lMField >= 0)
                For Each pFeature As IFeature In pGroup
                    pLine.AddPoint(Vertex(pFeature, lZField, lMField, -1))
                Next
                Dim pValues As Dictionary(Of String, Object) = Nothing
                If bStats Then pValues = New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase) From {{sLengthField, CType(pLine, IPolyline).Length}}
                WriteFeature(pCursor, pOutFC, CType(pLine, IGeometry), pGroup(0), pValues)
            Next
            pCursor.Flush()
            Return pOutFC
        Catch ex As Exception
            sError = ex.Message
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' One polygon per value of sCaseField (one for all points when it is empty), its ring through
    ''' the points in OID order. Z and/or M as in PointToPolylineZM; with bTranslate each Z is
    ''' reduced by the point's value in sTranslationField. The first point's height and case values
    ''' are carried to the polygon. Only the points that pFilter takes are used, when it is given.
    ''' </summary>
    Public Function PointToPolygonZM(ByVal pPoints As IFeatureClass, ByVal sOutFC As String, ByVal sHeightField As String, ByVal bTranslate As Boolean, ByVal sTranslationField As String, ByVal sZMFields As String, ByVal sZMType As String, ByVal sCaseField As String, ByRef sError As String, Optional ByVal pFilter As IQueryFilter = Nothing) As IFeatureClass
        Try
            If Not CheckInput(pPoints, sError) Then Return Nothing
            Dim pFields As New List(Of IField)
            For Each sField As String In {sHeightField, sCaseField}
                If sField = "" Then Continue For
                Dim lField As Integer = RequiredField(pPoints, sField, sError)
                If lField < 0 Then Return Nothing
                pFields.Add(CloneField(pPoints.Fields.Field(lField)))
            Next
            Dim lCaseField As Integer = If(sCaseField = "", -1, pPoints.FindField(sCaseField))
            Dim lTranslationField As Integer = -1
            If bTranslate Then
                lTranslationField = RequiredField(pPoints, sTranslationField, sError)
                If lTranslationField < 0 Then Return Nothing
            End If
            Dim lZField, lMField As Integer
            If Not ZMFieldIndexes(pPoints, sZMFields, sZMType, lZField, lMField, sError) Then Return Nothing

            Dim pOutFC As IFeatureClass = CreateOutput(sOutFC, esriGeometryType.esriGeometryPolygon, lZField >= 0, lMField >= 0, SpatialReferenceOf(pPoints), pFields, sError)
            If pOutFC Is Nothing Then Return Nothing
            Dim pCursor As IFeatureCursor = pOutFC.Insert(True)
            For Each pGroup As List(Of IFeature) In GroupFeatures(pPoints, lCaseField, pFilter)
                ' A ring needs three points.
                If pGroup.Count < 3 Then Continue For
                Dim pRing As IPointCollection = NewShape(New Polygon, lZField >= 0, lMField >= 0)
                For Each pFeature As IFeature In pGroup
                    pRing.AddPoint(Vertex(pFeature, lZField, lMField, lTranslationField))
                Next
                CType(pRing, IPolygon).Close()
                WriteFeature(pCursor, pOutFC, CType(pRing, IGeometry), pGroup(0), Nothing)
            Next
            pCursor.Flush()
            Return pOutFC
        Catch ex As Exception
            sError = ex.Message
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Each point measured on the nearest line (within dDistance; 0 means any distance): the
    ''' point with its fields plus the line's OID, the distance along the line, the line's length,
    ''' the line's Z and M there (when the points carry Z or M) and the line's angle there. The
    ''' output is in pSR when given, else in the points' coordinate system.
    ''' </summary>
    Public Function MeasurePoints(ByVal pPoints As IFeatureClass, ByVal pLines As IFeatureClass, ByVal sOutFC As String, ByVal dDistance As Double, ByVal pSR As ISpatialReference, ByRef sError As String) As IFeatureClass
        Try
            If Not CheckInput(pPoints, sError) OrElse Not CheckInput(pLines, sError) Then Return Nothing
            If Not (GeoHelpers.IsZAware(pLines) Or GeoHelpers.IsMAware(pLines)) Then
                sError = "The lines must be Z or M aware."
                Return Nothing
            End If
            Dim bZ As Boolean = GeoHelpers.IsZAware(pPoints)
            Dim bM As Boolean = GeoHelpers.IsMAware(pPoints)
            Dim pFields As List(Of IField) = AttributeFields(pPoints, "")
            pFields.Add(NewField("LINE_OID", esriFieldType.esriFieldTypeInteger))
            pFields.Add(NewField("MEAS_DIST", esriFieldType.esriFieldTypeDouble))
            pFields.Add(NewField("LINE_LEN", esriFieldType.esriFieldTypeDouble))
            If bZ Then pFields.Add(NewField("Z_VALUE", esriFieldType.esriFieldTypeDouble))
            If bM Then pFields.Add(NewField("M_VALUE", esriFieldType.esriFieldTypeDouble))
            pFields.Add(NewField("ANGLE", esriFieldType.esriFieldTypeDouble))
            Dim pOutFC As IFeatureClass = CreateOutput(sOutFC, esriGeometryType.esriGeometryPoint, bZ, bM, If(pSR, SpatialReferenceOf(pPoints)), pFields, sError)
            If pOutFC Is Nothing Then Return Nothing

            Dim pLineFeatures As List(Of IFeature) = GroupFeatures(pLines, -1)(0)
            Dim pCursor As IFeatureCursor = pOutFC.Insert(True)
            For Each pFeature As IFeature In GroupFeatures(pPoints, -1)(0)
                Dim pPoint As IPoint = CType(pFeature.ShapeCopy, IPoint)
                If pPoint Is Nothing OrElse pPoint.IsEmpty Then Continue For
                ' The nearest line; lines farther than dDistance do not count.
                Dim pNearest As IFeature = Nothing
                Dim dNearest As Double = Double.MaxValue
                For Each pLineFeature As IFeature In pLineFeatures
                    If pLineFeature.Shape Is Nothing OrElse pLineFeature.Shape.IsEmpty Then Continue For
                    Dim d As Double = CType(pLineFeature.Shape, IProximityOperator).ReturnDistance(pPoint)
                    If d < dNearest Then
                        dNearest = d
                        pNearest = pLineFeature
                    End If
                Next
                If pNearest Is Nothing OrElse (dDistance > 0 AndAlso dNearest > dDistance) Then Continue For

                Dim pLine As IPolyline = CType(pNearest.Shape, IPolyline)
                Dim pOnLine As IPoint = New Point
                Dim dAlong, dFrom As Double
                Dim bRight As Boolean
                pLine.QueryPointAndDistance(esriSegmentExtension.esriNoExtension, pPoint, False, pOnLine, dAlong, dFrom, bRight)
                Dim pValues As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase) From {
                    {"LINE_OID", pNearest.OID}, {"MEAS_DIST", dAlong}, {"LINE_LEN", pLine.Length},
                    {"Z_VALUE", NumberOrNull(pOnLine.Z)}, {"M_VALUE", NumberOrNull(pOnLine.M)}, {"ANGLE", AngleAt(pLine, dAlong)}}
                If pSR IsNot Nothing Then CType(pPoint, IGeometry).Project(pSR)
                WriteFeature(pCursor, pOutFC, CType(pPoint, IGeometry), pFeature, pValues)
            Next
            pCursor.Flush()
            Return pOutFC
        Catch ex As Exception
            sError = ex.Message
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Each polyline cut into pieces, each with the input's attributes plus MY_OID (the source
    ''' OID): NO_SNAP into its single parts, VERTEX at every vertex, INTERSECTION where another line
    ''' crosses or touches it, END where another line's end lies within dRadius, SNAP at the
    ''' vertices of other lines within dRadius.
    ''' </summary>
    Public Function SplitPolylineBasic(ByVal pLines As IFeatureClass, ByVal sOutFC As String, ByVal sSnapType As String, ByVal dRadius As Double, ByRef sLog As String) As IFeatureClass
        Try
            If Not CheckInput(pLines, sLog) Then Return Nothing
            If System.Array.IndexOf({"NO_SNAP", "SNAP", "END", "VERTEX", "INTERSECTION"}, sSnapType) < 0 Then
                sLog = "Unknown snap type: " & sSnapType
                Return Nothing
            End If
            Dim bZ As Boolean = GeoHelpers.IsZAware(pLines)
            Dim bM As Boolean = GeoHelpers.IsMAware(pLines)
            Dim pFields As List(Of IField) = AttributeFields(pLines, "")
            pFields.Add(NewField("MY_OID", esriFieldType.esriFieldTypeInteger))
            Dim pOutFC As IFeatureClass = CreateOutput(sOutFC, esriGeometryType.esriGeometryPolyline, bZ, bM, SpatialReferenceOf(pLines), pFields, sLog)
            If pOutFC Is Nothing Then Return Nothing

            Dim pFeatures As List(Of IFeature) = GroupFeatures(pLines, -1)(0)
            Dim pCursor As IFeatureCursor = pOutFC.Insert(True)
            For Each pFeature As IFeature In pFeatures
                If pFeature.Shape Is Nothing OrElse pFeature.Shape.IsEmpty Then Continue For
                Dim pParts As IGeometryCollection = CType(pFeature.Shape, IGeometryCollection)
                For k As Integer = 0 To pParts.GeometryCount - 1
                    Dim pPart As IPolyline = CType(NewShape(New Polyline, bZ, bM), IPolyline)
                    CType(pPart, IGeometryCollection).AddGeometry(CType(CType(pParts.Geometry(k), IClone).Clone(), IGeometry))
                    Dim pCuts As New List(Of Double)
                    Dim pVertices As IPointCollection = CType(pPart, IPointCollection)
                    If sSnapType = "VERTEX" Then
                        For i As Integer = 1 To pVertices.PointCount - 2
                            pCuts.Add(DistanceAlong(pPart, pVertices.Point(i)))
                        Next
                    ElseIf sSnapType <> "NO_SNAP" Then
                        For Each pOther As IFeature In pFeatures
                            If pOther.OID = pFeature.OID OrElse pOther.Shape Is Nothing OrElse pOther.Shape.IsEmpty Then Continue For
                            For Each pPoint As IPoint In CutPoints(pPart, CType(pOther.Shape, IPolyline), sSnapType, dRadius)
                                pCuts.Add(DistanceAlong(pPart, pPoint))
                            Next
                        Next
                    End If
                    For Each pPiece As IPolyline In CutAt(pPart, pCuts, bZ, bM)
                        WriteFeature(pCursor, pOutFC, CType(pPiece, IGeometry), pFeature, New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase) From {{"MY_OID", pFeature.OID}})
                    Next
                Next
            Next
            pCursor.Flush()
            Return pOutFC
        Catch ex As Exception
            sLog = ex.Message
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' The points of pOther at which pPart is cut: INTERSECTION where they cross or touch, END
    ''' pOther's ends within dRadius, SNAP pOther's vertices within dRadius.
    ''' </summary>
    Private Shared Function CutPoints(ByVal pPart As IPolyline, ByVal pOther As IPolyline, ByVal sSnapType As String, ByVal dRadius As Double) As List(Of IPoint)
        Dim pPoints As New List(Of IPoint)
        If sSnapType = "INTERSECTION" Then
            If CType(pPart, IRelationalOperator).Disjoint(CType(pOther, IGeometry)) Then Return pPoints
            Dim pCross As IPointCollection = TryCast(CType(pPart, ITopologicalOperator).Intersect(CType(pOther, IGeometry), esriGeometryDimension.esriGeometry0Dimension), IPointCollection)
            If pCross Is Nothing Then Return pPoints
            For i As Integer = 0 To pCross.PointCount - 1
                pPoints.Add(pCross.Point(i))
            Next
        Else
            Dim pCandidates As New List(Of IPoint)
            If sSnapType = "END" Then
                pCandidates.Add(pOther.FromPoint)
                pCandidates.Add(pOther.ToPoint)
            Else
                Dim pVertices As IPointCollection = CType(pOther, IPointCollection)
                For i As Integer = 0 To pVertices.PointCount - 1
                    pCandidates.Add(pVertices.Point(i))
                Next
            End If
            For Each pPoint As IPoint In pCandidates
                If CType(pPart, IProximityOperator).ReturnDistance(pPoint) <= dRadius Then pPoints.Add(pPoint)
            Next
        End If
        Return pPoints
    End Function

    ''' <summary>The distance along pLine of the place nearest to pPoint.</summary>
    Private Shared Function DistanceAlong(ByVal pLine As IPolyline, ByVal pPoint As IPoint) As Double
        Dim pOnLine As IPoint = New Point
        Dim dAlong, dFrom As Double
        Dim bRight As Boolean
        pLine.QueryPointAndDistance(esriSegmentExtension.esriNoExtension, pPoint, False, pOnLine, dAlong, dFrom, bRight)
        Return dAlong
    End Function

    ''' <summary>
    ''' The pieces of the single-part pLine cut at the given distances along it; cuts at its ends
    ''' and zero-length pieces are left out. Cut points get Z and M interpolated by QueryPoint.
    ''' </summary>
    Private Shared Function CutAt(ByVal pLine As IPolyline, ByVal pCuts As List(Of Double), ByVal bZ As Boolean, ByVal bM As Boolean) As List(Of IPolyline)
        Const dTolerance As Double = 0.000000001
        Dim pVertices As IPointCollection = CType(pLine, IPointCollection)
        Dim dLength As Double = pLine.Length
        Dim pSorted As List(Of Double) = pCuts.Where(Function(d) d > dTolerance AndAlso d < dLength - dTolerance).Distinct().OrderBy(Function(d) d).ToList()
        Dim pPieces As New List(Of IPolyline)
        Dim pPiece As IPointCollection = NewShape(New Polyline, bZ, bM)
        pPiece.AddPoint(pVertices.Point(0))
        Dim dAlong As Double = 0
        Dim i As Integer = 1
        For Each dCut As Double In pSorted
            ' Vertices before the cut go into the current piece.
            Do While i < pVertices.PointCount
                Dim dNext As Double = dAlong + PlanarDistance(pVertices.Point(i - 1), pVertices.Point(i))
                If dNext > dCut + dTolerance Then Exit Do
                dAlong = dNext
                pPiece.AddPoint(pVertices.Point(i))
                i += 1
            Loop
            Dim pCutPoint As IPoint
            If Math.Abs(dAlong - dCut) <= dTolerance Then
                pCutPoint = pVertices.Point(i - 1)
            Else
                pCutPoint = New Point
                pLine.QueryPoint(esriSegmentExtension.esriNoExtension, dCut, False, pCutPoint)
                pPiece.AddPoint(pCutPoint)
            End If
            If CType(pPiece, IPolyline).Length > dTolerance Then pPieces.Add(CType(pPiece, IPolyline))
            pPiece = NewShape(New Polyline, bZ, bM)
            pPiece.AddPoint(pCutPoint)
        Next
        For j As Integer = i To pVertices.PointCount - 1
            pPiece.AddPoint(pVertices.Point(j))
        Next
        If CType(pPiece, IPolyline).Length > dTolerance Then pPieces.Add(CType(pPiece, IPolyline))
        Return pPieces
    End Function

    ''' <summary>The planar distance between two points.</summary>
    Private Shared Function PlanarDistance(ByVal pFrom As IPoint, ByVal pTo As IPoint) As Double
        Return Math.Sqrt((pTo.X - pFrom.X) ^ 2 + (pTo.Y - pFrom.Y) ^ 2)
    End Function

    ''' <summary>The angle in degrees (counter-clockwise from east) of the segment of pLine at dAlong.</summary>
    Private Shared Function AngleAt(ByVal pLine As IPolyline, ByVal dAlong As Double) As Double
        Dim pSegments As ISegmentCollection = CType(pLine, ISegmentCollection)
        Dim dStart As Double = 0
        For i As Integer = 0 To pSegments.SegmentCount - 1
            Dim pSegment As ISegment = pSegments.Segment(i)
            If dStart + pSegment.Length >= dAlong OrElse i = pSegments.SegmentCount - 1 Then
                Return Math.Atan2(pSegment.ToPoint.Y - pSegment.FromPoint.Y, pSegment.ToPoint.X - pSegment.FromPoint.X) * 180 / Math.PI
            End If
            dStart += pSegment.Length
        Next
        Return 0
    End Function

    ''' <summary>The point of a point feature as a new vertex, Z and M taken from the given fields (-1: none), Z reduced by the translation field's value.</summary>
    Private Shared Function Vertex(ByVal pFeature As IFeature, ByVal lZField As Integer, ByVal lMField As Integer, ByVal lTranslationField As Integer) As IPoint
        Dim pSource As IPoint = CType(pFeature.Shape, IPoint)
        Dim pVertex As IPoint = CType(NewShape(New Point, lZField >= 0, lMField >= 0), IPoint)
        pVertex.PutCoords(pSource.X, pSource.Y)
        If lZField >= 0 Then
            pVertex.Z = ToDouble(pFeature.Value(lZField))
            If lTranslationField >= 0 Then pVertex.Z -= ToDouble(pFeature.Value(lTranslationField))
        End If
        If lMField >= 0 Then pVertex.M = ToDouble(pFeature.Value(lMField))
        Return pVertex
    End Function

    ''' <summary>
    ''' The indexes of the Z and M fields named in sZMFields, read as the tools build it: for their
    ''' ZM code both names joined by the separator resource, for Z or M one name; -1 where none.
    ''' False with the reason when a named field is missing.
    ''' </summary>
    Private Shared Function ZMFieldIndexes(ByVal pFC As IFeatureClass, ByVal sZMFields As String, ByVal sZMType As String, ByRef lZField As Integer, ByRef lMField As Integer, ByRef sError As String) As Boolean
        lZField = -1
        lMField = -1
        If sZMType = EmbeddedResources.GetString(90717) Then 'ZM
            Dim sSeparator As String = EmbeddedResources.GetString(45876)
            ' The split is where the separator lies between two field names.
            For k As Integer = 1 To sZMFields.Length - 1
                If String.CompareOrdinal(sZMFields, k, sSeparator, 0, sSeparator.Length) <> 0 Then Continue For
                Dim lZ As Integer = pFC.FindField(sZMFields.Substring(0, k))
                Dim lM As Integer = pFC.FindField(sZMFields.Substring(Math.Min(k + sSeparator.Length, sZMFields.Length)))
                If lZ >= 0 AndAlso lM >= 0 Then
                    lZField = lZ
                    lMField = lM
                    Return True
                End If
            Next
            sError = "The Z and M fields were not found: " & sZMFields
            Return False
        ElseIf sZMType = EmbeddedResources.GetString(49317) Then 'Z
            lZField = RequiredField(pFC, sZMFields, sError)
            Return lZField >= 0
        ElseIf sZMType = EmbeddedResources.GetString(90527) Then 'M
            lMField = RequiredField(pFC, sZMFields, sError)
            Return lMField >= 0
        End If
        Return True
    End Function

    ' ---- Shared steps of the core (also used by WGTEGeneralFRClass) ----

    ''' <summary>True when the input exists and has features; otherwise False with the reason.</summary>
    Friend Shared Function CheckInput(ByVal pInFC As IFeatureClass, ByRef sError As String) As Boolean
        If pInFC Is Nothing Then
            sError = "The input was not found."
            Return False
        End If
        If pInFC.FeatureCount(Nothing) = 0 Then
            sError = "The input " & CType(pInFC, IDataset).Name & " has no features."
            Return False
        End If
        Return True
    End Function

    ''' <summary>The index of a field that must exist; -1 with the reason when it does not.</summary>
    Friend Shared Function RequiredField(ByVal pFC As IFeatureClass, ByVal sField As String, ByRef sError As String) As Integer
        Dim lField As Integer = If(sField = "", -1, pFC.FindField(sField))
        If lField < 0 Then sError = "The field '" & sField & "' was not found."
        Return lField
    End Function

    ''' <summary>The feature class of the feature layer named sName in pMap, or Nothing.</summary>
    Friend Shared Function LayerFeatureClass(ByVal pMap As IMap, ByVal sName As String) As IFeatureClass
        For i As Integer = 0 To pMap.LayerCount - 1
            Dim pLayer As ILayer = pMap.Layer(i)
            If TypeOf pLayer Is IFeatureLayer AndAlso pLayer.Name = sName Then Return CType(pLayer, IFeatureLayer).FeatureClass
        Next
        Return Nothing
    End Function

    ''' <summary>The spatial reference of a feature class.</summary>
    Friend Shared Function SpatialReferenceOf(ByVal pFC As IFeatureClass) As ISpatialReference
        Return CType(pFC, IGeoDataset).SpatialReference
    End Function

    ''' <summary>The features of pFC (those pFilter takes, when given) in OID order, grouped by the value of field lField in order of first appearance (-1: one group).</summary>
    Friend Shared Function GroupFeatures(ByVal pFC As IFeatureClass, ByVal lField As Integer, Optional ByVal pFilter As IQueryFilter = Nothing) As List(Of List(Of IFeature))
        Dim pGroups As New List(Of List(Of IFeature))
        Dim pByValue As New Dictionary(Of String, List(Of IFeature))
        Dim pCursor As IFeatureCursor = pFC.Search(pFilter, False)
        Dim pFeature As IFeature = pCursor.NextFeature
        Do Until pFeature Is Nothing
            Dim sKey As String = If(lField < 0, "", Convert.ToString(pFeature.Value(lField)))
            If Not pByValue.ContainsKey(sKey) Then
                pByValue(sKey) = New List(Of IFeature)
                pGroups.Add(pByValue(sKey))
            End If
            pByValue(sKey).Add(pFeature)
            pFeature = pCursor.NextFeature
        Loop
        If pGroups.Count = 0 Then pGroups.Add(New List(Of IFeature))
        Return pGroups
    End Function

    ''' <summary>Copies of the attribute fields of pFC (neither OID nor shape), leaving out sLeaveOut.</summary>
    Friend Shared Function AttributeFields(ByVal pFC As IFeatureClass, ByVal sLeaveOut As String) As List(Of IField)
        Dim pFields As New List(Of IField)
        For i As Integer = 0 To pFC.Fields.FieldCount - 1
            Dim pField As IField = pFC.Fields.Field(i)
            If pField.Type = esriFieldType.esriFieldTypeOID OrElse pField.Type = esriFieldType.esriFieldTypeGeometry Then Continue For
            If sLeaveOut <> "" AndAlso String.Equals(pField.Name, sLeaveOut, StringComparison.OrdinalIgnoreCase) Then Continue For
            pFields.Add(CloneField(pField))
        Next
        Return pFields
    End Function

    ''' <summary>A copy of a field.</summary>
    Friend Shared Function CloneField(ByVal pField As IField) As IField
        Return CType(CType(pField, IClone).Clone(), IField)
    End Function

    ''' <summary>A new attribute field of the given name and type.</summary>
    Friend Shared Function NewField(ByVal sName As String, ByVal fieldType As esriFieldType) As IField
        Dim pField As IFieldEdit = New Field
        pField.Name_2 = sName
        pField.Type_2 = fieldType
        Return CType(pField, IField)
    End Function

    ''' <summary>
    ''' Creates the output feature class at sOutPath (a shapefile in an existing folder) with the
    ''' OID and shape fields and the given attribute fields. Nothing, with the reason, when the
    ''' output already exists or cannot be made.
    ''' </summary>
    Friend Shared Function CreateOutput(ByVal sOutPath As String, ByVal geometryType As esriGeometryType, ByVal bZ As Boolean, ByVal bM As Boolean, ByVal pSR As ISpatialReference, ByVal pAttributeFields As List(Of IField), ByRef sError As String) As IFeatureClass
        Dim sFolder As String = System.IO.Path.GetDirectoryName(sOutPath)
        Dim sName As String = System.IO.Path.GetFileNameWithoutExtension(sOutPath)
        If sName = "" OrElse Not Directory.Exists(sFolder) Then
            sError = "The output location " & sOutPath & " is not valid."
            Return Nothing
        End If
        Dim pWorkspace As IWorkspace = New ShapefileWorkspaceFactory().OpenFromFile(sFolder, 0)
        If CType(pWorkspace, IWorkspace2).NameExists(esriDatasetType.esriDTFeatureClass, sName) Then
            sError = "The output " & sOutPath & " already exists."
            Return Nothing
        End If
        Dim pGeometryDef As IGeometryDefEdit = New GeometryDef
        pGeometryDef.GeometryType_2 = geometryType
        pGeometryDef.HasZ_2 = bZ
        pGeometryDef.HasM_2 = bM
        pGeometryDef.SpatialReference_2 = pSR
        Dim pShapeField As IFieldEdit = CType(NewField("Shape", esriFieldType.esriFieldTypeGeometry), IFieldEdit)
        pShapeField.GeometryDef_2 = CType(pGeometryDef, IGeometryDef)
        Dim pFields As IFieldsEdit = New Fields
        pFields.AddField(NewField("FID", esriFieldType.esriFieldTypeOID))
        pFields.AddField(CType(pShapeField, IField))
        For Each pField As IField In pAttributeFields
            pFields.AddField(pField)
        Next
        Return CType(pWorkspace, IFeatureWorkspace).CreateFeatureClass(sName, CType(pFields, IFields), Nothing, Nothing, esriFeatureType.esriFTSimple, "Shape", "")
    End Function

    ''' <summary>
    ''' Inserts one feature: the shape, and for each attribute field its value in pValues, else the
    ''' value of the same-named field of pSource (when given).
    ''' </summary>
    Friend Shared Sub WriteFeature(ByVal pCursor As IFeatureCursor, ByVal pOutFC As IFeatureClass, ByVal pShape As IGeometry, ByVal pSource As IFeature, ByVal pValues As Dictionary(Of String, Object))
        Dim pBuffer As IFeatureBuffer = pOutFC.CreateFeatureBuffer()
        pBuffer.Shape = pShape
        For j As Integer = 0 To pOutFC.Fields.FieldCount - 1
            Dim pField As IField = pOutFC.Fields.Field(j)
            If pField.Type = esriFieldType.esriFieldTypeOID OrElse pField.Type = esriFieldType.esriFieldTypeGeometry Then Continue For
            If pValues IsNot Nothing AndAlso pValues.ContainsKey(pField.Name) Then
                pBuffer.Value(j) = pValues(pField.Name)
            ElseIf pSource IsNot Nothing Then
                Dim lSource As Integer = CType(pSource.Class, IFeatureClass).FindField(pField.Name)
                If lSource >= 0 Then pBuffer.Value(j) = pSource.Value(lSource)
            End If
        Next
        pCursor.InsertFeature(pBuffer)
    End Sub

    ''' <summary>
    ''' Copies pInFC to sOutPath as the same geometry type without Z and M, every feature with its
    ''' attributes, leaving out the field sLeaveOut when given.
    ''' </summary>
    Friend Shared Function CopyWithoutZM(ByVal pInFC As IFeatureClass, ByVal sOutPath As String, ByVal sLeaveOut As String, ByRef sError As String) As IFeatureClass
        If Not CheckInput(pInFC, sError) Then Return Nothing
        Dim pOutFC As IFeatureClass = CreateOutput(sOutPath, pInFC.ShapeType, False, False, SpatialReferenceOf(pInFC), AttributeFields(pInFC, sLeaveOut), sError)
        If pOutFC Is Nothing Then Return Nothing
        Dim pCursor As IFeatureCursor = pOutFC.Insert(True)
        For Each pFeature As IFeature In GroupFeatures(pInFC, -1)(0)
            Dim pShape As IGeometry = pFeature.ShapeCopy
            If pShape IsNot Nothing Then pShape = NewShape(pShape, False, False)
            WriteFeature(pCursor, pOutFC, pShape, pFeature, Nothing)
        Next
        pCursor.Flush()
        Return pOutFC
    End Function

    ''' <summary>Sets the Z and M awareness of a geometry and returns it.</summary>
    Friend Shared Function NewShape(ByVal pShape As Object, ByVal bZ As Boolean, ByVal bM As Boolean) As Object
        CType(pShape, IZAware).ZAware = bZ
        CType(pShape, IMAware).MAware = bM
        Return pShape
    End Function

    ''' <summary>A field value as a number (0 for a null).</summary>
    Private Shared Function ToDouble(ByVal oValue As Object) As Double
        If oValue Is Nothing OrElse IsDBNull(oValue) Then Return 0
        Return CDbl(oValue)
    End Function

    ''' <summary>A number, or a null for NaN.</summary>
    Private Shared Function NumberOrNull(ByVal dValue As Double) As Object
        If Double.IsNaN(dValue) Then Return DBNull.Value
        Return dValue
    End Function

End Class
End Namespace
