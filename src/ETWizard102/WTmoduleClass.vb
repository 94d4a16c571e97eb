Option Strict Off
Option Explicit On

Imports System.Globalization
Imports System.IO
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports GeoTools
Imports GeoWizardsInterop

Namespace ETWizard102.Pub
''' <summary>
''' The preprocessing around the helper program (m_etgw): writes the files it reads and builds the
''' output feature classes from the files it writes back. Files are plain text, one vertex a line,
''' "id part x y" with invariant numbers; consecutive lines with the same id and part form one point
''' set, path or ring, and consecutive lines with the same id one record. The ids written are source
''' OIDs; the helper's records carry the source id or a running number.
''' </summary>
Public Class WTmoduleClass

    Private Shared ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture

#Region "Writers"

    ''' <summary>
    ''' Writes every vertex of the input's shapes (in pSRef when given) once, under the OID of the
    ''' first feature that has it. Returns the number of points, or -1 with sMessage set.
    ''' </summary>
    Public Function ETM_WritePointCoords(ByVal pFC As IFeatureClass, ByVal sFile As String, ByVal sIdField As String, _
                                         ByVal pSRef As ISpatialReference, ByVal dZ As Double, ByVal iMaxPtDens As Integer, _
                                         ByVal sOwner As String, ByVal sDSID As String, ByRef sMessage As String) As Integer
        Try
            Dim pSeen As New HashSet(Of String)
            Using w As New StreamWriter(sFile, False)
                For Each pFeature In Features(pFC)
                    For Each pPart In Parts(pFeature.ShapeCopy, pSRef)
                        For Each pPoint In pPart
                            If pSeen.Add(pPoint.X.ToString("R", Inv) & " " & pPoint.Y.ToString("R", Inv)) Then WriteVertex(w, pFeature.OID, 0, pPoint)
                        Next
                    Next
                Next
            End Using
            Return pSeen.Count
        Catch ex As Exception
            sMessage = ex.Message
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Writes the rings of the input polygons. Segments are split so that no written point is
    ''' further than dStep (when bDensify) or else dMaxSpacing from the next, adding at most
    ''' iMaxPtDens points a segment. False with sMessage on error; iCancel -1 on a cancel.
    ''' </summary>
    Public Function ETM_WritePolygonsDGD(ByVal pFC As IFeatureClass, ByVal sFile As String, ByVal bDensify As Boolean, _
                                         ByVal dStep As Double, ByVal dMaxSpacing As Double, ByVal iMaxPtDens As Integer, _
                                         ByVal sIdField As String, ByVal sDSID As String, ByRef sMessage As String, _
                                         ByRef iCancel As Integer) As Boolean
        Dim dSpacing As Double = If(bDensify AndAlso dStep > 0, dStep, dMaxSpacing)
        Return WriteParts(pFC, sFile, Nothing, False, 0, dSpacing, iMaxPtDens, sMessage, iCancel)
    End Function

    ''' <summary>
    ''' Writes the paths of the input lines as arcs (in pSRef when given). With bClean, points
    ''' closer than dTol to the previous one are left out. False with sMessage on error.
    ''' </summary>
    Public Function ETM_WritePolyCoords(ByVal pFC As IFeatureClass, ByVal sFile As String, ByVal bClean As Boolean, _
                                        ByVal dTol As Double, ByVal sIdField As String, ByVal pSRef As ISpatialReference, _
                                        ByVal dZ As Double, ByVal dM As Double, ByVal iMaxPtDens As Integer, ByVal sFld As String, _
                                        ByVal sOwner As String, ByRef sMessage As String, ByRef iCancel As Integer) As Boolean
        Return WriteParts(pFC, sFile, pSRef, bClean, dTol, 0, 0, sMessage, iCancel)
    End Function

    ''' <summary>
    ''' Line preprocessing: writes the union of all input lines, so overlapping stretches are
    ''' written once; bClean and dTol as in ETM_WritePolyCoords. False with sMessage on error.
    ''' </summary>
    Public Function ETM_WritePolyArcCoords(ByVal pFC As IFeatureClass, ByVal sOutName As String, ByVal sFile As String, _
                                           ByVal bClean As Boolean, ByVal dTol As Double, ByVal iMaxPtDens As Integer, _
                                           ByVal sOwner As String, ByRef sMessage As String, ByRef iCancel As Integer) As Boolean
        Try
            Dim pUnion As IGeometry = Nothing
            For Each pFeature In Features(pFC)
                If Not Continues(iCancel) Then Return False
                Dim pShape As IGeometry = pFeature.ShapeCopy
                If pShape Is Nothing OrElse pShape.IsEmpty Then Continue For
                pUnion = If(pUnion Is Nothing, pShape, CType(pUnion, ITopologicalOperator).Union(pShape))
            Next
            If pUnion Is Nothing Then
                sMessage = "The input has no lines."
                Return False
            End If
            Using w As New StreamWriter(sFile, False)
                WriteShape(w, 1, pUnion, Nothing, bClean, dTol, 0, 0)
            End Using
            Return True
        Catch ex As Exception
            sMessage = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Gaps: creates sOutName holding a copy of the input polygons and their attributes, and writes
    ''' their rings for the helper (densified as in ETM_WritePolygonsDGD with dFuzzy). Nothing with
    ''' sMessage on error.
    ''' </summary>
    Public Function ETM_PreProcessGaps(ByVal pFC As IFeatureClass, ByVal sOutName As String, ByVal sFile As String, _
                                       ByVal dFuzzy As Double, ByVal iMaxPtDens As Integer, ByVal sOwner As String, _
                                       ByRef sMessage As String, ByRef iCancel As Integer) As IFeatureClass
        Dim pOutFC As IFeatureClass = ETM_ExportFC(pFC, sOutName, "", "", "")
        If pOutFC Is Nothing Then
            sMessage = "The output " & sOutName & " could not be created."
            Return Nothing
        End If
        If Not WriteParts(pFC, sFile, Nothing, False, 0, dFuzzy, iMaxPtDens, sMessage, iCancel) Then Return Nothing
        Return pOutFC
    End Function

#End Region

#Region "Readers"

    ''' <summary>
    ''' The helper's Thiessen polygons as sOutName with the generating feature's OID in c_pFldID and,
    ''' with bAtt, that feature's attributes. Nothing on failure.
    ''' </summary>
    Public Function ETM_CreateThiessen(ByVal pFC As IFeatureClass, ByVal sOutName As String, ByVal sPolysFile As String, _
                                       ByVal iCount As Integer, ByVal bAtt As Boolean, ByVal sOwner As String, _
                                       ByVal sDSID As String) As IFeatureClass
        Dim sMessage As String = ""
        Dim pFields As List(Of IField) = If(bAtt, ETGW_CoreClass.AttributeFields(pFC, PolygonTools.c_pFldID), New List(Of IField))
        pFields.Insert(0, ETGW_CoreClass.NewField(PolygonTools.c_pFldID, esriFieldType.esriFieldTypeInteger))
        Return CreateFromFile(pFC, sOutName, sPolysFile, esriGeometryType.esriGeometryPolygon, pFields, PolygonTools.c_pFldID, bAtt, 0, 0, sMessage)
    End Function

    ''' <summary>
    ''' The helper's polygons as a new class. sTarget is c_pntFeaturesFCOwner for an intermediate
    ''' class in the temp folder (sOutName stays free), c_pntFCOwner for sOutName, both numbered in
    ''' c_POLY_FID; any other value writes sOutName and names the field that takes the record id.
    ''' Polygons smaller than dMinArea are left out. Nothing with sMessage on failure.
    ''' </summary>
    Public Function ETM_CreatePolygons(ByVal pFC As IFeatureClass, ByVal sOutName As String, ByVal sFile As String, _
                                       ByVal iCount As Integer, ByVal sTarget As String, ByVal dMinArea As Double, _
                                       ByVal sOwner As String, ByRef sMessage As String, ByRef iCancel As Integer) As IFeatureClass
        Dim sIdField As String = PolygonTools.c_POLY_FID
        If sTarget = PolygonTools.c_pntFeaturesFCOwner Then
            sOutName = IO.Path.Combine(IO.Path.GetTempPath(), "poly" & Guid.NewGuid().ToString("N").Substring(0, 6))
        ElseIf sTarget <> PolygonTools.c_pntFCOwner Then
            sIdField = sTarget
        End If
        Dim pFields As New List(Of IField) From {ETGW_CoreClass.NewField(sIdField, esriFieldType.esriFieldTypeInteger)}
        Return CreateFromFile(pFC, sOutName, sFile, esriGeometryType.esriGeometryPolygon, pFields, sIdField, False, dMinArea, 0, sMessage)
    End Function

    ''' <summary>ETM_CreatePolygons for line preprocessing: every polygon is kept.</summary>
    Public Function ETM_CreatePolygonsWithArcs(ByVal pFC As IFeatureClass, ByVal sOutName As String, ByVal sFile As String, _
                                               ByVal sTarget As String, ByVal sOwner As String, ByRef sMessage As String, _
                                               ByRef iCancel As Integer) As IFeatureClass
        Return ETM_CreatePolygons(pFC, sOutName, sFile, 0, sTarget, 0, sOwner, sMessage, iCancel)
    End Function

    ''' <summary>
    ''' The helper's centerlines as sOutName, each with the source polygon's OID in sIdField; paths
    ''' shorter than dMin are left out, and with bSmooth each inner vertex is averaged with its
    ''' neighbours. Nothing on failure.
    ''' </summary>
    Public Function ETM_CreateCenterLines(ByVal pFC As IFeatureClass, ByVal sOutName As String, ByVal sFile As String, _
                                          ByVal dMin As Double, ByVal bSmooth As Boolean, ByVal iCount As Integer, _
                                          ByVal sIdField As String, ByVal sDSID As String) As IFeatureClass
        Dim sMessage As String = ""
        Dim pFields As New List(Of IField) From {ETGW_CoreClass.NewField(sIdField, esriFieldType.esriFieldTypeInteger)}
        Return CreateFromFile(pFC, sOutName, sFile, esriGeometryType.esriGeometryPolyline, pFields, sIdField, False, 0, _
                              If(bSmooth, -dMin, dMin), sMessage)
    End Function

    ''' <summary>Copies every feature of pSrcFC with its attributes to sOutName. Nothing on failure.</summary>
    Public Function ETM_ExportFC(ByVal pSrcFC As IFeatureClass, ByVal sOutName As String, ByVal sIdField As String, _
                                 ByVal sFrom As String, ByVal sTo As String) As IFeatureClass
        Dim sError As String = ""
        Dim pOutFC As IFeatureClass = ETGW_CoreClass.CreateOutput(sOutName, pSrcFC.ShapeType, GeoHelpers.IsZAware(pSrcFC), _
                                                                  GeoHelpers.IsMAware(pSrcFC), ETGW_CoreClass.SpatialReferenceOf(pSrcFC), _
                                                                  ETGW_CoreClass.AttributeFields(pSrcFC, ""), sError)
        If pOutFC Is Nothing Then Return Nothing
        Dim pInsert As IFeatureCursor = pOutFC.Insert(True)
        For Each pFeature In Features(pSrcFC)
            ETGW_CoreClass.WriteFeature(pInsert, pOutFC, pFeature.ShapeCopy, pFeature, Nothing)
        Next
        pInsert.Flush()
        Return pOutFC
    End Function

    ''' <summary>Appends the helper's gap polygons, with empty attributes, to pOutFC. False with sMessage on error.</summary>
    Public Function ETM_AppendGapPolygons(ByVal pOutFC As IFeatureClass, ByVal sFile As String, ByVal sOwner As String, _
                                          ByRef sMessage As String, ByRef iCancel As Integer) As Boolean
        Try
            Dim pInsert As IFeatureCursor = pOutFC.Insert(True)
            For Each pRecord In ReadRecords(sFile)
                ETGW_CoreClass.WriteFeature(pInsert, pOutFC, BuildShape(pRecord.Value, esriGeometryType.esriGeometryPolygon, 0), Nothing, Nothing)
            Next
            pInsert.Flush()
            Return True
        Catch ex As Exception
            sMessage = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>Called after a cancel, a "no gap" result or an error of the helper: nothing is left to do.</summary>
    Public Sub DoNothing()
    End Sub

#End Region

#Region "Files and shapes"

    ''' <summary>The features of a class in OID order.</summary>
    Private Shared Function Features(ByVal pFC As IFeatureClass) As List(Of IFeature)
        Return ETGW_CoreClass.GroupFeatures(pFC, -1)(0)
    End Function

    ''' <summary>False, with iCancel -1, once the running preprocessing was cancelled.</summary>
    Private Shared Function Continues(ByRef iCancel As Integer) As Boolean
        If AppState.ProgressCancel Is Nothing OrElse AppState.ProgressCancel.Continue() Then Return True
        iCancel = -1
        Return False
    End Function

    ''' <summary>The point lists of a shape's parts (one list for a point or multipoint), in pSRef when given.</summary>
    Private Shared Function Parts(ByVal pShape As IGeometry, ByVal pSRef As ISpatialReference) As List(Of List(Of IPoint))
        Dim pParts As New List(Of List(Of IPoint))
        If pShape Is Nothing OrElse pShape.IsEmpty Then Return pParts
        If pSRef IsNot Nothing Then pShape.Project(pSRef)
        If TypeOf pShape Is IPoint Then
            pParts.Add(New List(Of IPoint) From {CType(pShape, IPoint)})
        ElseIf TypeOf pShape Is IMultipoint Then
            pParts.Add(Points(CType(pShape, IPointCollection)))
        Else
            Dim pCollection As IGeometryCollection = CType(pShape, IGeometryCollection)
            For i = 0 To pCollection.GeometryCount - 1
                pParts.Add(Points(CType(pCollection.Geometry(i), IPointCollection)))
            Next
        End If
        Return pParts
    End Function

    ''' <summary>The points of a point collection.</summary>
    Private Shared Function Points(ByVal pCollection As IPointCollection) As List(Of IPoint)
        Dim pPoints As New List(Of IPoint)
        For i = 0 To pCollection.PointCount - 1
            pPoints.Add(pCollection.Point(i))
        Next
        Return pPoints
    End Function

    ''' <summary>Writes the parts of every feature's shape under its OID (see WriteShape).</summary>
    Private Shared Function WriteParts(ByVal pFC As IFeatureClass, ByVal sFile As String, ByVal pSRef As ISpatialReference, _
                                       ByVal bClean As Boolean, ByVal dTol As Double, ByVal dSpacing As Double, _
                                       ByVal iMaxPtDens As Integer, ByRef sMessage As String, ByRef iCancel As Integer) As Boolean
        Try
            Dim lWritten As Integer = 0
            Using w As New StreamWriter(sFile, False)
                For Each pFeature In Features(pFC)
                    If Not Continues(iCancel) Then Return False
                    lWritten += WriteShape(w, pFeature.OID, pFeature.ShapeCopy, pSRef, bClean, dTol, dSpacing, iMaxPtDens)
                Next
            End Using
            If lWritten = 0 Then sMessage = "The input has no shapes to write."
            Return lWritten > 0
        Catch ex As Exception
            sMessage = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes a shape's parts under lId: with bClean leaving out points closer than dTol to the
    ''' previous one, and with dSpacing above 0 adding points so that none is further than dSpacing
    ''' from the next (at most iMaxPtDens a segment). Returns the number of parts written.
    ''' </summary>
    Private Shared Function WriteShape(ByVal w As StreamWriter, ByVal lId As Integer, ByVal pShape As IGeometry, ByVal pSRef As ISpatialReference, _
                                       ByVal bClean As Boolean, ByVal dTol As Double, ByVal dSpacing As Double, ByVal iMaxPtDens As Integer) As Integer
        Dim lPart As Integer = 0
        For Each pPart In Parts(pShape, pSRef)
            Dim pLast As IPoint = Nothing
            For Each pPoint In pPart
                If pLast IsNot Nothing Then
                    Dim dLength As Double = Math.Sqrt((pPoint.X - pLast.X) ^ 2 + (pPoint.Y - pLast.Y) ^ 2)
                    If bClean AndAlso dLength <= dTol Then Continue For
                    If dSpacing > 0 Then
                        Dim n As Integer = Math.Min(CInt(Math.Ceiling(dLength / dSpacing)) - 1, iMaxPtDens)
                        For k = 1 To n
                            Dim t As Double = k / (n + 1)
                            w.WriteLine(String.Format(Inv, "{0} {1} {2:R} {3:R}", lId, lPart, pLast.X + t * (pPoint.X - pLast.X), pLast.Y + t * (pPoint.Y - pLast.Y)))
                        Next
                    End If
                End If
                WriteVertex(w, lId, lPart, pPoint)
                pLast = pPoint
            Next
            lPart += 1
        Next
        Return lPart
    End Function

    ''' <summary>Writes one vertex line.</summary>
    Private Shared Sub WriteVertex(ByVal w As StreamWriter, ByVal lId As Integer, ByVal lPart As Integer, ByVal pPoint As IPoint)
        w.WriteLine(String.Format(Inv, "{0} {1} {2:R} {3:R}", lId, lPart, pPoint.X, pPoint.Y))
    End Sub

    ''' <summary>The records of a helper file in order: id and its parts as coordinate lists.</summary>
    Private Shared Function ReadRecords(ByVal sFile As String) As List(Of KeyValuePair(Of Integer, List(Of List(Of Double()))))
        Dim pRecords As New List(Of KeyValuePair(Of Integer, List(Of List(Of Double()))))
        Dim lLastId As Integer = Integer.MinValue, lLastPart As Integer = Integer.MinValue
        For Each sLine In File.ReadLines(sFile)
            Dim t As String() = sLine.Split(" "c)
            If t.Length < 4 Then Continue For
            Dim lId As Integer = Integer.Parse(t(0), Inv), lPart As Integer = Integer.Parse(t(1), Inv)
            If pRecords.Count = 0 OrElse lId <> lLastId Then
                pRecords.Add(New KeyValuePair(Of Integer, List(Of List(Of Double())))(lId, New List(Of List(Of Double()))))
                lLastPart = Integer.MinValue
            End If
            Dim pParts = pRecords(pRecords.Count - 1).Value
            If lPart <> lLastPart Then pParts.Add(New List(Of Double()))
            pParts(pParts.Count - 1).Add({Double.Parse(t(2), NumberStyles.Float, Inv), Double.Parse(t(3), NumberStyles.Float, Inv)})
            lLastId = lId : lLastPart = lPart
        Next
        Return pRecords
    End Function

    ''' <summary>
    ''' A polygon (rings) or polyline (paths) from a record's parts. For polylines, paths shorter
    ''' than |dMinLength| are left out, and a negative dMinLength also smooths them. Nothing when no
    ''' part is left.
    ''' </summary>
    Private Shared Function BuildShape(ByVal pParts As List(Of List(Of Double())), ByVal geometryType As esriGeometryType, _
                                       ByVal dMinLength As Double) As IGeometry
        Dim pShape As IGeometryCollection = If(geometryType = esriGeometryType.esriGeometryPolygon, CType(New Polygon, IGeometryCollection), CType(New Polyline, IGeometryCollection))
        For Each pCoords In pParts
            If dMinLength < 0 AndAlso pCoords.Count > 2 Then
                Dim pSmooth As New List(Of Double()) From {pCoords(0)}
                For i = 1 To pCoords.Count - 2
                    pSmooth.Add({(pCoords(i - 1)(0) + 2 * pCoords(i)(0) + pCoords(i + 1)(0)) / 4, (pCoords(i - 1)(1) + 2 * pCoords(i)(1) + pCoords(i + 1)(1)) / 4})
                Next
                pSmooth.Add(pCoords(pCoords.Count - 1))
                pCoords = pSmooth
            End If
            ' A one-part shape of the same type gives the ring or path to add.
            Dim pSingle As IPointCollection = If(geometryType = esriGeometryType.esriGeometryPolygon, CType(New Polygon, IPointCollection), CType(New Polyline, IPointCollection))
            For Each c In pCoords
                Dim pPoint As IPoint = New Point
                pPoint.PutCoords(c(0), c(1))
                pSingle.AddPoint(pPoint)
            Next
            If geometryType = esriGeometryType.esriGeometryPolyline AndAlso CType(pSingle, IPolyline).Length < Math.Abs(dMinLength) Then Continue For
            pShape.AddGeometry(CType(pSingle, IGeometryCollection).Geometry(0))
        Next
        If pShape.GeometryCount = 0 Then Return Nothing
        Return CType(pShape, IGeometry)
    End Function

    ''' <summary>
    ''' Creates sOutName from the template's spatial reference with pFields and writes a feature per
    ''' record of sFile: the record id in sIdField, the attributes of the source feature with that
    ''' OID when bAttributes, polygons smaller than dMinArea left out, polyline paths as BuildShape
    ''' says for dMinLength. Nothing with sMessage on failure.
    ''' </summary>
    Private Shared Function CreateFromFile(ByVal pTemplateFC As IFeatureClass, ByVal sOutName As String, ByVal sFile As String, _
                                           ByVal geometryType As esriGeometryType, ByVal pFields As List(Of IField), _
                                           ByVal sIdField As String, ByVal bAttributes As Boolean, ByVal dMinArea As Double, _
                                           ByVal dMinLength As Double, ByRef sMessage As String) As IFeatureClass
        Try
            Dim pOutFC As IFeatureClass = ETGW_CoreClass.CreateOutput(sOutName, geometryType, False, False, _
                                                                      ETGW_CoreClass.SpatialReferenceOf(pTemplateFC), pFields, sMessage)
            If pOutFC Is Nothing Then Return Nothing
            Dim pInsert As IFeatureCursor = pOutFC.Insert(True)
            For Each pRecord In ReadRecords(sFile)
                Dim pShape As IGeometry = BuildShape(pRecord.Value, geometryType, dMinLength)
                If pShape Is Nothing Then Continue For
                If geometryType = esriGeometryType.esriGeometryPolygon Then
                    CType(pShape, ITopologicalOperator).Simplify()
                    If CType(pShape, IArea).Area < dMinArea Then Continue For
                End If
                Dim pSource As IFeature = If(bAttributes, pTemplateFC.GetFeature(pRecord.Key), Nothing)
                Dim dicValues As New Dictionary(Of String, Object) From {{sIdField, pRecord.Key}}
                ETGW_CoreClass.WriteFeature(pInsert, pOutFC, pShape, pSource, dicValues)
            Next
            pInsert.Flush()
            Return pOutFC
        Catch ex As Exception
            sMessage = ex.Message
            Return Nothing
        End Try
    End Function

#End Region

End Class
End Namespace
