Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports GeoTools

Namespace GeoWizardsInterop
''' <summary>
''' The core that the wizards, the About/Register/Request commands and GeoTools call: the licence
''' members and the wizards' runs on layers of a map. A run returns False with the reason in its
''' ByRef callback text.
''' </summary>
Partial Public Class WGTEGeneralFRClass

    ''' <summary>True while a licence is held (set by a successful IsLicensed).</summary>
    Private Shared m_bLicenceHeld As Boolean = False

    ''' <summary>
    ''' True only when the registry licence that the gates read is present and holds. sPath gets
    ''' where it looked, sInfo the reason.
    ''' </summary>
    Public Function IsLicensed(ByRef sPath As String, ByRef sInfo As String) As Boolean
        RegistryNative.FillValue()
        sPath = RegistryNative.DefaultPath
        If 2 * RegistryNative.FirstIndexes(5) + RegistryNative.FirstIndexes(2) + RegistryNative.FirstIndexes(9) + 2 * RegistryNative.FirstIndexes(8) = 28 Then
            m_bLicenceHeld = True
            sInfo = "The licence is valid."
            Return True
        End If
        sInfo = "No valid licence was found in the registry."
        Return False
    End Function

    ''' <summary>Checks a held licence back in; False when none is held.</summary>
    Public Function ETFReleaseLicense() As Boolean
        If Not m_bLicenceHeld Then Return False
        m_bLicenceHeld = False
        Return True
    End Function

    ''' <summary>ZM-to-plain wizard, multipoint layers: the layer copied to sOutFC without Z and M.</summary>
    Public Function ET_ZMshapeToShapeRun(ByVal sInFC As String, ByVal sOutFC As String, ByVal sHiddenField As String, ByVal sNta As String, ByVal pMap As IMap, ByRef sReturnFC As String) As Boolean
        Return LayerWithoutZM(sInFC, sOutFC, sHiddenField, pMap, sReturnFC)
    End Function

    ''' <summary>ZM-to-plain wizard, polygon layers: the layer copied to sOutFC without Z and M.</summary>
    Public Function ET_PolygonZMToPointRun(ByVal sInFC As String, ByVal sOutFC As String, ByVal sHiddenField As String, ByVal sNta As String, ByVal pMap As IMap, ByRef sReturnFC As String) As Boolean
        Return LayerWithoutZM(sInFC, sOutFC, sHiddenField, pMap, sReturnFC)
    End Function

    ''' <summary>ZM-to-plain wizard, polyline layers: the layer copied to sOutFC without Z and M.</summary>
    Public Function ET_PolylineZMToPointRun(ByVal sInFC As String, ByVal sOutFC As String, ByVal sHiddenField As String, ByVal sNta As String, ByVal pMap As IMap, ByRef sReturnFC As String) As Boolean
        Return LayerWithoutZM(sInFC, sOutFC, sHiddenField, pMap, sReturnFC)
    End Function

    ''' <summary>ZM-to-plain wizard, point layers: the layer copied to sOutFC without Z and M.</summary>
    Public Function ET_PointZMToPointRun(ByVal sInFC As String, ByVal sOutFC As String, ByVal sHiddenField As String, ByVal sNta As String, ByVal pMap As IMap, ByRef sReturnFC As String) As Boolean
        Return LayerWithoutZM(sInFC, sOutFC, sHiddenField, pMap, sReturnFC)
    End Function

    ''' <summary>The named layer of pMap copied to sOutFC without Z and M, leaving out sHiddenField when given.</summary>
    Private Function LayerWithoutZM(ByVal sInFC As String, ByVal sOutFC As String, ByVal sHiddenField As String, ByVal pMap As IMap, ByRef sReturnFC As String) As Boolean
        Try
            Return ETGW_CoreClass.CopyWithoutZM(ETGW_CoreClass.LayerFeatureClass(pMap, sInFC), sOutFC, sHiddenField, sReturnFC) IsNot Nothing
        Catch ex As Exception
            sReturnFC = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The enclosing (convex hull) polygon of each feature of the layer. Mode ET4_1 dissolves the
    ''' hulls and keeps the largest part, ET4_2 dissolves and keeps every disjunct part, ET4_3
    ''' leaves out each hull that overlaps one already written; any other mode writes one hull per
    ''' feature with its attributes.
    ''' </summary>
    Public Function ET_FeaturesToEHPolygonRun(ByVal sLayer As String, ByVal sOutFC As String, ByVal sKeyword As String, ByVal sMode As String, ByVal sVerbose As String, ByVal pMap As IMap, ByRef sCallback As String) As Boolean
        Try
            Dim pInFC As IFeatureClass = ETGW_CoreClass.LayerFeatureClass(pMap, sLayer)
            If Not ETGW_CoreClass.CheckInput(pInFC, sCallback) Then Return False
            Dim bDissolve As Boolean = sMode = "ET4_1" OrElse sMode = "ET4_2"
            Dim pFields As List(Of IField) = If(bDissolve, New List(Of IField), ETGW_CoreClass.AttributeFields(pInFC, ""))
            Dim pOutFC As IFeatureClass = ETGW_CoreClass.CreateOutput(sOutFC, esriGeometryType.esriGeometryPolygon, False, False, ETGW_CoreClass.SpatialReferenceOf(pInFC), pFields, sCallback)
            If pOutFC Is Nothing Then Return False

            ' The hull of each feature; points and straight lines give no area and are left out.
            Dim pHulls As New List(Of KeyValuePair(Of IFeature, IGeometry))
            For Each pFeature As IFeature In ETGW_CoreClass.GroupFeatures(pInFC, -1)(0)
                If pFeature.Shape Is Nothing OrElse pFeature.Shape.IsEmpty Then Continue For
                Dim pHull As IGeometry = CType(pFeature.Shape, ITopologicalOperator).ConvexHull()
                If TypeOf pHull Is IPolygon AndAlso Not pHull.IsEmpty Then pHulls.Add(New KeyValuePair(Of IFeature, IGeometry)(pFeature, ETGW_CoreClass.NewShape(pHull, False, False)))
            Next

            Dim pCursor As IFeatureCursor = pOutFC.Insert(True)
            If bDissolve AndAlso pHulls.Count > 0 Then
                Dim pUnion As IGeometry = pHulls(0).Value
                For i As Integer = 1 To pHulls.Count - 1
                    pUnion = CType(pUnion, ITopologicalOperator).Union(pHulls(i).Value)
                Next
                Dim pParts As List(Of IGeometry) = PolygonParts(CType(pUnion, IPolygon4))
                If sMode = "ET4_1" Then pParts = {pParts.OrderByDescending(Function(p) CType(p, IArea).Area).First()}.ToList()
                For Each pPart As IGeometry In pParts
                    ETGW_CoreClass.WriteFeature(pCursor, pOutFC, pPart, Nothing, Nothing)
                Next
            Else
                Dim pWritten As New List(Of IGeometry)
                For Each pHull As KeyValuePair(Of IFeature, IGeometry) In pHulls
                    If sMode = "ET4_3" AndAlso pWritten.Any(Function(w) Overlap(w, pHull.Value)) Then Continue For
                    ETGW_CoreClass.WriteFeature(pCursor, pOutFC, pHull.Value, pHull.Key, Nothing)
                    pWritten.Add(pHull.Value)
                Next
            End If
            pCursor.Flush()
            Return True
        Catch ex As Exception
            sCallback = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>True when the interiors of two polygons meet (touching alone does not count).</summary>
    Private Shared Function Overlap(ByVal pFirst As IGeometry, ByVal pSecond As IGeometry) As Boolean
        Dim pRelation As IRelationalOperator = CType(pFirst, IRelationalOperator)
        Return Not pRelation.Disjoint(pSecond) AndAlso Not pRelation.Touches(pSecond)
    End Function

    ''' <summary>Each exterior ring of a polygon, with its holes, as a polygon of its own.</summary>
    Private Shared Function PolygonParts(ByVal pPolygon As IPolygon4) As List(Of IGeometry)
        Dim pParts As New List(Of IGeometry)
        Dim pExteriors As IGeometryCollection = CType(pPolygon.ExteriorRingBag, IGeometryCollection)
        For i As Integer = 0 To pExteriors.GeometryCount - 1
            Dim pRing As IRing = CType(pExteriors.Geometry(i), IRing)
            Dim pPart As IGeometryCollection = New Polygon
            pPart.AddGeometry(CType(CType(pRing, ESRI.ArcGIS.esriSystem.IClone).Clone(), IGeometry))
            Dim pHoles As IGeometryCollection = CType(pPolygon.InteriorRingBag(pRing), IGeometryCollection)
            For j As Integer = 0 To pHoles.GeometryCount - 1
                pPart.AddGeometry(CType(CType(pHoles.Geometry(j), ESRI.ArcGIS.esriSystem.IClone).Clone(), IGeometry))
            Next
            pParts.Add(CType(pPart, IGeometry))
        Next
        Return pParts
    End Function

    ''' <summary>
    ''' The layer copied to sOutFC with each shape repaired (invalid rings and self-intersections
    ''' made valid); empty shapes are left out. sCallback says how many were repaired or left out.
    ''' </summary>
    Public Function ET_FixGeometryRun(ByVal sLayer As String, ByVal sOutFC As String, ByVal sVerbose As String, ByVal pMap As IMap, ByRef sCallback As String) As Boolean
        Try
            Dim pInFC As IFeatureClass = ETGW_CoreClass.LayerFeatureClass(pMap, sLayer)
            If Not ETGW_CoreClass.CheckInput(pInFC, sCallback) Then Return False
            Dim pOutFC As IFeatureClass = ETGW_CoreClass.CreateOutput(sOutFC, pInFC.ShapeType, GeoHelpers.IsZAware(pInFC), GeoHelpers.IsMAware(pInFC), ETGW_CoreClass.SpatialReferenceOf(pInFC), ETGW_CoreClass.AttributeFields(pInFC, ""), sCallback)
            If pOutFC Is Nothing Then Return False
            Dim lRepaired As Integer = 0
            Dim lLeftOut As Integer = 0
            Dim pCursor As IFeatureCursor = pOutFC.Insert(True)
            For Each pFeature As IFeature In ETGW_CoreClass.GroupFeatures(pInFC, -1)(0)
                Dim pShape As IGeometry = pFeature.ShapeCopy
                If pShape IsNot Nothing AndAlso Not pShape.IsEmpty AndAlso TypeOf pShape Is ITopologicalOperator Then
                    Dim pTopo As ITopologicalOperator = CType(pShape, ITopologicalOperator)
                    If Not pTopo.IsSimple Then
                        pTopo.Simplify()
                        lRepaired += 1
                    End If
                End If
                If pShape Is Nothing OrElse pShape.IsEmpty Then
                    lLeftOut += 1
                    Continue For
                End If
                ETGW_CoreClass.WriteFeature(pCursor, pOutFC, pShape, pFeature, Nothing)
            Next
            pCursor.Flush()
            sCallback = lRepaired & " shape(s) repaired, " & lLeftOut & " left out."
            Return True
        Catch ex As Exception
            sCallback = ex.Message
            Return False
        End Try
    End Function

End Class
End Namespace
