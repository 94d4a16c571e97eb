' Provides geometry helpers for random sampling and closest-feature matching.
' ET_PolygonRandomPoints draws points uniformly over a polygon's envelope and keeps those inside
' the polygon. ET_PolylineRandomPoints picks random fractions of a line's length.
' ET_GetStartEndOffsetPoints gives the offset positions of a line's two ends.
' ET_ClosestDistanceBasic copies both inputs to temporary feature classes, joins them spatially,
' walks the joined rows under a cancellable progress dialog to pick one distance feature per input
' ID, and deletes the temporary classes before returning. Errors are reported through sMes or a
' message box and produce Nothing or False instead of exceptions.
Imports System.Windows.Forms
Imports System.Math
Imports System.Runtime.InteropServices

Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.AnalysisTools
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Display
Imports AlviLor
Imports GeoWizardsInterop

Namespace GeoTools
Partial Module SpatialTools

#Region "ET Tools - Create Random Point Functions"

#Region "ET_GetStartEndOffsetPoints"
    ''' <summary>
    ''' Both outputs must be existing point objects, because only their coordinates are set. The
    ''' start comes from offsetting the first segment and the end from offsetting the last, so a
    ''' one-segment line uses the same segment for both. When OffsetLine returns Nothing, that point
    ''' keeps its previous coordinates and the function still returns True. An empty polyline fails
    ''' at Segment(0) and returns False after showing the message.
    ''' </summary>
    Public Function ET_GetStartEndOffsetPoints(ByVal pSourcePl As IPolyline, ByVal dOffset As Double, ByRef pSP As IPoint, ByRef pEP As IPoint) As Boolean
        Dim sMes As String
        Dim sTitle As String
        Dim bMess As Boolean
        Dim pETPoint1 As ETPoint
        Dim pETPoint2 As ETPoint
        Dim pETLine1 As ETLine
        Dim pETLine2 As ETLine

        Dim pSegColl As ISegmentCollection
        Dim pSeg As ISegment
        Dim pSegLast As ISegment

        Try

            pSegColl = pSourcePl
            pETLine1 = Nothing
            pETLine2 = Nothing

            pSeg = pSegColl.Segment(0)
            pETPoint1 = New ETPoint(pSeg.FromPoint.X, pSeg.FromPoint.Y)
            pETPoint2 = New ETPoint(pSeg.ToPoint.X, pSeg.ToPoint.Y)

            pETLine1 = LineOffsetter.OffsetLine(pETPoint1, pETPoint2, dOffset)
            If Not pETLine1 Is Nothing Then
                pSP.PutCoords(pETLine1.Start.X, pETLine1.Start.Y)
            End If

            ' SegmentCount - 1 is the last segment. The End of its offset line gives the end
            ' point, mirroring how Start of the first offset segment gives the start point.
            pSegLast = pSegColl.Segment(pSegColl.SegmentCount - 1)
            pETPoint1 = New ETPoint(pSegLast.FromPoint.X, pSegLast.FromPoint.Y)
            pETPoint2 = New ETPoint(pSegLast.ToPoint.X, pSegLast.ToPoint.Y)

            pETLine1 = LineOffsetter.OffsetLine(pETPoint1, pETPoint2, dOffset)
            If Not pETLine1 Is Nothing Then
                pEP.PutCoords(pETLine1.[End].X, pETLine1.[End].Y)
            End If

            Return True
        Catch ex As Exception
            sMes = Err.Description
            sTitle = EmbeddedResources.GetString(59019)
            bMess = False
            InputDialogs.ShowMessage(sMes, sTitle, bMess)
            Return False
        End Try
    End Function
#End Region

#Region "ET_PolygonRandomPoints"
    ''' <summary>
    ''' Returns a multipoint of lNumberPoints distinct points inside the polygon, or Nothing with
    ''' sMes set on an error. A nonzero dMinDist makes it sample from a buffered copy of the polygon
    ''' instead. When that buffer fails or has no area, the original polygon is used, sMes carries a
    ''' warning, and points are still returned.
    ''' </summary>
    Public Function ET_PolygonRandomPoints(ByVal pPolygon As IPolygon4, _
                                           ByVal lNumberPoints As Long, _
                                           ByRef sMes As String, _
                                           Optional ByVal iPrec As Integer = 5, _
                                           Optional ByVal dMinDist As Double = 0) As IPointCollection
        Dim pMPoint As IPointCollection
        Dim pPoint As IPoint
        Dim dEnvXmin As Double
        Dim dEnvYmin As Double
        Dim dEnvW As Double
        Dim dEnvH As Double
        Dim sPt As String
        Dim dX As Double
        Dim dY As Double

        Dim laPoints As List(Of String)
        Dim lCounter As Long
        Dim pArea As IArea
        Dim pRelOp As IRelationalOperator
        Dim pPolygon2 As IPolygon4

        Dim pEnvelope As IEnvelope

        Try
            'Initialize the random-number generator by calling Randomize without an argument.
            Randomize()

            If dMinDist = 0 Then
                pPolygon2 = pPolygon
            Else
                ' Math.Abs(...) * -1 turns any sign of dMinDist into a negative buffer distance.
                ' For example, both 5 and -5 become -5.
                pPolygon2 = ET_BufferPolygon(pPolygon, Math.Abs(dMinDist) * -1, iPrec)
                If (pPolygon2 Is Nothing) Then
                    sMes = EmbeddedResources.GetString(59098)
                    pPolygon2 = pPolygon
                End If
            End If
            ' If the buffer collapsed the shape, its area is 0 or less, and sampling falls back to
            ' the input polygon.
            pArea = pPolygon2
            If (pArea.Area <= 0) Then
                sMes = EmbeddedResources.GetString(59098)
                pPolygon2 = pPolygon
            End If
            pRelOp = pPolygon2

            ' Sampling is rejection-based: points are drawn uniformly over this envelope and kept
            ' only when the polygon contains them.
            pEnvelope = pPolygon2.Envelope

            dEnvXmin = pEnvelope.LowerLeft.X
            dEnvYmin = pEnvelope.LowerLeft.Y
            dEnvW = pEnvelope.Width
            dEnvH = pEnvelope.Height

            laPoints = New List(Of String)

            lCounter = 0
            pMPoint = New ESRI.ArcGIS.Geometry.MultipointClass()

            While (lCounter < lNumberPoints)

                ' Rnd returns a value in [0, 1), so X spans [xmin, xmin + width). Example: xmin
                ' 100, width 50 and Rnd 0.3 give X = 115.
                dX = dEnvXmin + dEnvW * Rnd()
                dY = dEnvYmin + dEnvH * Rnd()

                ' Duplicates are detected by comparing the coordinates as text rounded to 7
                ' decimals. Two draws that agree to that precision count as one point, and the
                ' second is drawn again.
                sPt = FormatNumber(dX, 7) + EmbeddedResources.GetString(45876) + FormatNumber(dY, 7)

                If Not laPoints.Contains(sPt) Then
                    pPoint = New PointClass()
                    pPoint.PutCoords(dX, dY)
                    ' Points outside the polygon, in the envelope's corners or in holes, are
                    ' discarded without being counted. The loop runs until lNumberPoints points
                    ' are accepted, and a zero or negative count gives an empty multipoint.
                    If pRelOp.Contains(pPoint) Then
                        pMPoint.AddPoint(pPoint)
                        lCounter = lCounter + 1
                        ' Add the point coords as a string in a list
                        laPoints.Add(sPt)
                    End If

                End If
                ' loop until we get the requested number of points.

            End While

            ET_PolygonRandomPoints = pMPoint

        Catch ex As Exception
            sMes = Err.Description
            ET_PolygonRandomPoints = Nothing
        End Try
    End Function
#End Region

#Region "ET_PolylineRandomPoints"
    ''' <summary>
    ''' Returns lNumberPoints points, each keyed by its position along the line as a fraction of the
    ''' length rounded to iPrec decimals. The keys are therefore distinct and ordered by distance
    ''' from the start. dMinDist trims that distance from both ends. A zero-length line returns
    ''' Nothing with sMes set.
    ''' </summary>
    Public Function ET_PolylineRandomPoints(ByVal pPolyline As ESRI.ArcGIS.Geometry.IPolyline, _
                                            ByVal lNumberPoints As Long, _
                                            ByRef sMes As String, _
                                            Optional ByVal iPrec As Integer = 5, _
                                            Optional ByVal dMinDist As Double = 0) As Dictionary(Of Double, ESRI.ArcGIS.Geometry.IPoint)
        Dim pMPoint As IPointCollection
        Dim pRow As Double
        Dim pPoint As IPoint
        Dim lCounter As Long
        Dim pDctPoints As Dictionary(Of Double, IPoint)

        Dim dRatio As Double
        Dim dMin As Double
        Dim dMax As Double

        If pPolyline.Length = 0 Then
            sMes = EmbeddedResources.GetString(59199)
            Return Nothing
        End If

        Try

            ' Example: a length of 1000 and dMinDist 100 give dRatio 0.1, so positions are drawn
            ' only in [0.1, 0.9].
            dRatio = dMinDist / pPolyline.Length
            dMin = dRatio
            dMax = 1 - dRatio

            ' Some distances leave no valid range: the whole length or more, or more than half of
            ' it (600 of 1000 gives dMin 0.6 and dMax 0.4). In those cases the full line is used
            ' and sMes carries a warning.
            If dRatio >= 1 Then
                sMes = EmbeddedResources.GetString(59098)
                dMin = 0 : dMax = 1
            ElseIf (dMax - dMin) < 0 Then
                sMes = EmbeddedResources.GetString(59098)
                dMin = 0 : dMax = 1
            End If

            'Initialize the random-number generator by calling Randomize without an argument.
            Randomize()

            pDctPoints = New Dictionary(Of Double, IPoint)

            lCounter = 0
            pMPoint = New ESRI.ArcGIS.Geometry.MultipointClass()

            While lCounter < lNumberPoints

                ' Rounding sets the key precision: with iPrec 5, Rnd 0.123456 becomes 0.12346.
                ' Only 10^iPrec + 1 distinct keys exist, so the loop can finish only when
                ' lNumberPoints is no more than the number of keys inside [dMin, dMax].
                pRow = Round(Rnd(), iPrec) 'Rnd between 0 and 1, kept to iPrec decimals as the key

                If pRow >= dMin And pRow <= dMax Then
                    If Not pDctPoints.ContainsKey(Round(pRow, iPrec)) Then
                        pPoint = New PointClass()
                        ' The True argument makes pRow a ratio of the total length, and
                        ' esriNoExtension keeps the point on the line itself.
                        pPolyline.QueryPoint(esriSegmentExtension.esriNoExtension, pRow, True, pPoint)
                        lCounter = lCounter + 1
                        ' pRow is already rounded, so it matches the key tested just above.
                        pDctPoints.Add(pRow, pPoint)
                    End If
                End If
                ' loop until we get the requested number of points.

            End While
            ET_PolylineRandomPoints = pDctPoints

        Catch ex As Exception
            sMes = Err.Description
            ET_PolylineRandomPoints = Nothing
        End Try
    End Function
#End Region

#End Region

#Region "Closest Distance (compute) Advanced"

#Region "ET_ClosestDistanceBasic"
    ''' <summary>
    ''' Maps each input feature's ID to one feature of the distance class, found through a spatial
    ''' join within dSearchTol. For line input against polygons, every joined pair is measured and
    ''' the nearest polygon is kept. For other combinations, the first joined row for an ID wins.
    ''' Any failure returns Nothing, and a cancel returns the matches gathered so far.
    ''' </summary>
    Public Function ET_ClosestDistanceBasic(ByVal pInFC As IFeatureClass, _
                                            ByVal pDistFC As IFeatureClass, _
                                            ByVal sOutFName As String, _
                                            ByVal dSearchTol As Double, _
                                            ByVal sTit As String, ByVal sDesc As String) As Dictionary(Of Integer, ESRI.ArcGIS.Geodatabase.IFeature)

        Dim pProg As IProgressDialog2 = Nothing
        Dim pStepPro As IStepProgressor = Nothing
        Dim pTrkCancel As ITrackCancel = Nothing
        Dim sMes As String
        Dim sTitle As String
        Dim bMess As Boolean
        Dim pFeatCurIn As IFeatureCursor = Nothing
        Dim pFCOut As IFeatureClass = Nothing
        Dim pFCT As IFeatureClass = Nothing
        Dim pFCs As IFeatureClass = Nothing
        Dim pFeatIn As IFeature
        Dim pFeatDist As IFeature
        Dim bDistFound As Boolean
        Dim dct_MinDist As Dictionary(Of Integer, Double)
        Dim bLinesToPolygons As Boolean
        Dim pInSR As ISpatialReference
        Dim pDistSR As ISpatialReference
        Dim sWorkspaceType As String
        Dim iInIDField As Integer
        Dim iDistIDField As Integer
        Dim dct_FeatPntIn As Dictionary(Of Integer, IGeometry)
        Dim dct_FeatPntDist As Dictionary(Of Integer, IFeature)
        Dim dct_Result As Dictionary(Of Integer, IFeature)
        Dim cMax As Integer
        Dim cStep As Integer
        Dim i As Integer
        Dim pGeomIn As IGeometry
        Dim sInFCPath As String
        Dim sDistFCPath As String
        Dim sDescStep As String
        Dim sJoinFCName As String
        Dim sEnterpriseGDBPath As String
        Dim dMinDist As Double
        Dim bRet As Boolean
        Dim pETGWGeneralExt As WGTEGeneralFRClass

        Try

            sInFCPath = GeoHelpers.GetFeatureClassPath(pInFC)
            sDistFCPath = GeoHelpers.GetFeatureClassPath(pDistFC)

            dct_FeatPntIn = New Dictionary(Of Integer, IGeometry)
            dct_FeatPntDist = New Dictionary(Of Integer, IFeature)

            Dim pGDSin As ESRI.ArcGIS.Geodatabase.IGeoDataset = CType(pInFC, ESRI.ArcGIS.Geodatabase.IGeoDataset) : pInSR = pGDSin.SpatialReference
            Dim pGDSDist As ESRI.ArcGIS.Geodatabase.IGeoDataset = CType(pDistFC, ESRI.ArcGIS.Geodatabase.IGeoDataset) : pDistSR = pGDSDist.SpatialReference

            sDescStep = sDesc & EmbeddedResources.GetString(59228)
            ' Fills dct_FeatPntIn with ID to geometry. The ID field name passed here is read back
            ' after the join through iInIDField.
            pFCOut = WorkspaceHelpers.ET_CreateSimpleFeatureClass(pInFC, sOutFName, EmbeddedResources.GetString(45586), pInSR, EmbeddedResources.GetString(59259), Nothing, dct_FeatPntIn, Nothing, sTit, sDescStep, False, False)
            ' Exit Function still runs the Finally block, which deletes whichever temporary
            ' classes exist at that point.
            If pFCOut Is Nothing Then
                ET_ClosestDistanceBasic = Nothing
                Exit Function
            End If

            sDescStep = sDesc & EmbeddedResources.GetString(59270)
            ' The distance layer is given pInSR, the input layer's spatial reference, not its own
            ' pDistSR. dct_FeatPntDist is filled for the lookups through iDistIDField.
            pFCT = WorkspaceHelpers.ET_CreateSimpleFeatureClass(pDistFC, sOutFName, EmbeddedResources.GetString(45586), pInSR, EmbeddedResources.GetString(59301), Nothing, Nothing, dct_FeatPntDist, sTit, sDescStep, False, False)
            If pFCT Is Nothing Then
                ET_ClosestDistanceBasic = Nothing
                Exit Function
            End If

            sDescStep = sDesc & EmbeddedResources.GetString(59312)
            sEnterpriseGDBPath = WorkspaceHelpers.GetEnterpriseGDBPath(sOutFName)
            sJoinFCName = WorkspaceHelpers.GetQualifiedName(sEnterpriseGDBPath, sOutFName)
            bLinesToPolygons = False

            sWorkspaceType = GeoHelpers.GetDefaultWorkspaceType()
            ' The first three letters of the default workspace type choose how the join runs. A
            ' match with either resource string uses the extension's ET_SpatialJoin2. Anything
            ' else uses ET_SpatialJoin under its own two-step progress dialog.
            Select Case (Left(sWorkspaceType, 3) = EmbeddedResources.GetString(56753) Or Left(sWorkspaceType, 3) = EmbeddedResources.GetString(56760))
                Case (True)
                    pETGWGeneralExt = New WGTEGeneralFRClass
                    'Sometimes the user select a similar name layer and the program has problems
                    Call AppState.ClearLayerSelection()
                    ' bLinesToPolygons makes the loop below measure every joined line and polygon
                    ' pair and keep only the nearest polygon for each line.
                    If pInFC.ShapeType = esriGeometryType.esriGeometryPolyline And pDistFC.ShapeType = esriGeometryType.esriGeometryPolygon Then
                        bLinesToPolygons = True
                        pFCs = pETGWGeneralExt.ET_SpatialJoin2(pFCOut, pFCT, sJoinFCName, EmbeddedResources.GetString(59343), _
                                                        False, dSearchTol, _
                                                        "", sTit, sDescStep, EmbeddedResources.GetString(59364))
                    Else
                        pFCs = pETGWGeneralExt.ET_SpatialJoin2(pFCOut, pFCT, sJoinFCName, EmbeddedResources.GetString(59397), _
                                                        False, dSearchTol, _
                                                        Nothing, EmbeddedResources.GetString(214), EmbeddedResources.GetString(59412), EmbeddedResources.GetString(53169))
                    End If
                Case Else
                    ' This short dialog covers only the join. It is finalized before the
                    ' per-feature dialog below reuses the same variables.
                    bRet = PolygonTools.ET_InitializeProgDialog(pProg, pStepPro, pTrkCancel, 2, 1, sTit, sDescStep, True) : pStepPro.Step()
                    If pInFC.ShapeType = esriGeometryType.esriGeometryPolyline And pDistFC.ShapeType = esriGeometryType.esriGeometryPolygon Then
                        bLinesToPolygons = True
                        pFCs = SpatialTools.ET_SpatialJoin(pFCOut, pFCT, sJoinFCName, EmbeddedResources.GetString(59343), False, dSearchTol, EmbeddedResources.GetString(59364))
                    Else
                        pFCs = SpatialTools.ET_SpatialJoin(pFCOut, pFCT, sJoinFCName, EmbeddedResources.GetString(59397), False, dSearchTol, EmbeddedResources.GetString(53169))
                    End If

                    bRet = PolygonTools.ET_FinalizeProgDialog(pProg, pStepPro, pTrkCancel)

            End Select


            If pFCs Is Nothing Then
                ET_ClosestDistanceBasic = Nothing
                Exit Function
            End If

            ' cMax counts joined rows, not input features. cStep sets how often the loop updates
            ' the message and checks for cancel.
            cMax = pFCs.FeatureCount(Nothing) : cStep = GeoHelpers.ET_GetStep(cMax)
            sDescStep = sDesc & EmbeddedResources.GetString(59441)
            bRet = PolygonTools.ET_InitializeProgDialog(pProg, pStepPro, pTrkCancel, cMax, cStep, sTit, sDescStep, True)
            pFeatCurIn = pFCs.Search(Nothing, False)
            pFeatIn = pFeatCurIn.NextFeature

            dct_MinDist = New Dictionary(Of Integer, Double)

            ' These field names are the ones passed to ET_CreateSimpleFeatureClass above. They
            ' carry through the join, and each joined row uses them to find its input geometry and
            ' its distance feature in the two dictionaries.
            iInIDField = pFCs.FindField(EmbeddedResources.GetString(59259)) : iDistIDField = pFCs.FindField(EmbeddedResources.GetString(59301))
            dct_Result = New Dictionary(Of Integer, IFeature)
            If bLinesToPolygons = True Then
                While (Not pFeatIn Is Nothing)
                    ' i starts at 0, so the first row updates the message. On a cancel the loop
                    ' exits, and the IDs matched so far are returned.
                    If (i Mod cStep = 0) Then
                        pStepPro.Message = i & EmbeddedResources.GetString(47307) & cMax & EmbeddedResources.GetString(47316)
                        bRet = pTrkCancel.Continue()
                        pStepPro.Step()
                        If (Not bRet) Then
                            Exit While
                        End If
                    End If
                    Dim pID1 As Integer = CInt(pFeatIn.Value(iInIDField))
                    Dim pID2 As Integer = CInt(pFeatIn.Value(iDistIDField))

                    ' A dictionary lookup throws when a joined ID is missing. The Catch then
                    ' reports the error, and the whole call returns Nothing.
                    pGeomIn = dct_FeatPntIn(pID1)
                    pFeatDist = dct_FeatPntDist(pID2)

                    dMinDist = -2
                    bDistFound = PolygonConversion.ET_GetDistHandle(pGeomIn, pFeatDist.Shape, dMinDist)

                    If bDistFound = True Then
                        If Not dct_Result.ContainsKey(pID1) Then
                            dct_Result.Add(pID1, pFeatDist)
                            dct_MinDist.Add(pID1, dMinDist)
                        ElseIf dMinDist < dct_MinDist(pID1) Then
                            dct_MinDist(pID1) = dMinDist
                            dct_Result(pID1) = pFeatDist
                        End If
                    End If

                    pFeatIn = pFeatCurIn.NextFeature
                    i = i + 1
                End While
            Else
                While (Not pFeatIn Is Nothing)
                    If (i Mod cStep = 0) Then
                        pStepPro.Message = i & EmbeddedResources.GetString(47307) & cMax & EmbeddedResources.GetString(47316)
                        bRet = pTrkCancel.Continue()
                        pStepPro.Step()
                        If (Not bRet) Then
                            Exit While
                        End If
                    End If
                    Dim pID1 As Integer = CInt(pFeatIn.Value(iInIDField))
                    Dim pID2 As Integer = CInt(pFeatIn.Value(iDistIDField))

                    pGeomIn = dct_FeatPntIn(pID1)
                    pFeatDist = dct_FeatPntDist(pID2)

                    ' With no distance measured, the first joined row for an input ID decides its
                    ' match, and later rows for that ID are ignored.
                    If Not dct_Result.ContainsKey(pID1) Then
                        dct_Result.Add(pID1, pFeatDist)
                    End If

                    pFeatIn = pFeatCurIn.NextFeature
                    i = i + 1
                End While
            End If
            pProg.HideDialog() : ET_ClosestDistanceBasic = dct_Result

        Catch ex As Exception
            sMes = Err.Description & GeoHelpers.GetErrorInfo()
            sTitle = EmbeddedResources.GetString(59472) : bMess = False
            InputDialogs.ShowMessage(sMes, sTitle, bMess)
            ET_ClosestDistanceBasic = Nothing
        Finally
            GeoHelpers.ET_ReleaseCOMObject(pFeatCurIn)
            bRet = PolygonTools.ET_FinalizeProgDialog(pProg, pStepPro, pTrkCancel)
            ' The three temporary classes are deleted on every exit path, including early returns
            ' and errors.
            WorkspaceHelpers.ENT_DeleteFeatureclass(pFCs) : WorkspaceHelpers.ENT_DeleteFeatureclass(pFCOut) : WorkspaceHelpers.ENT_DeleteFeatureclass(pFCT)
            GeoHelpers.ET_ReleaseCOMObject(pFeatCurIn)
        End Try

    End Function
#End Region

#End Region

End Module
End Namespace
