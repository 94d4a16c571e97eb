' Converts a feature class from one geometry type to another: polylines to multipoints, polygons
' to polylines, and multipoints to polylines. Each function rejects an input of the wrong shape
' type, then creates the output class through WorkspaceHelpers.CreateOutputFeatureClass. It walks
' every input feature with a search cursor, builds the new shape with the input class's Z and M
' awareness, and writes it through WorkspaceHelpers.InsertFeature using one insert cursor and one
' reused feature buffer. A step progressor lets the user cancel. Cancelling or any exception
' returns Nothing. The Finally block releases the cursors and closes the progress dialog on every
' exit.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace GeoTools
Module FeatureClassConverter

#Region "Conversion Functions PolyLines to MultiPoint, Polygon to Polyline and MultiPoints to PolyLine"
    'ET_PolylinesToMultipoints
    'PolyLines to MultiPoints
    Public Function ET_PolylinesToMultipoints(ByVal pInFC As ESRI.ArcGIS.Geodatabase.IFeatureClass, ByVal sOutFName As String, _
                                              ByVal sStatus As String, Optional ByVal sMessage As String = "") As IFeatureClass

        ' The cursors, buffer and progress objects are declared before Try so that Finally can
        ' release them whichever step fails. On the early shape-type exit they are still Nothing
        ' when they reach the release and finalize helpers.
        Dim pProgressDialog2 As IProgressDialog2 = Nothing
        Dim pStepProgressor As IStepProgressor = Nothing
        Dim pTracCancel As ITrackCancel = Nothing
        Dim bFlag As Boolean
        Dim bRes As Boolean
        ' The result starts as Nothing, so every Exit Function that does not assign it gives the
        ' caller Nothing.
        ET_PolylinesToMultipoints = Nothing
        Dim pOutFClass As IFeatureClass = Nothing
        Dim pInsertCursor As ESRI.ArcGIS.Geodatabase.IFeatureCursor = Nothing
        Dim pFeatBuffer As IFeatureBuffer = Nothing
        Dim pSearchCursor As IFeatureCursor = Nothing
        Dim pFeat As IFeature = Nothing
        Dim pOutZAware As IZAware = Nothing
        Dim pPnts As IPointCollection = Nothing
        ' lCurrentStep is appended to the error title in Catch to show how far the run got. A
        ' value of 0 means the failure came before the output class existed, 1 during progress
        ' setup, and 2 inside the cursor loop.
        Dim lCurrentStep As Long = 0
        Try
            'Check arguments

            If (pInFC.ShapeType <> ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline) Then
                ' Only polyline classes are accepted. Any other shape type shows a message and
                ' returns before an output class is created.
                Call InputDialogs.ShowMessage(EmbeddedResources.GetString(55029), EmbeddedResources.GetString(55092), False)
                ET_PolylinesToMultipoints = Nothing
                Exit Function
            End If


            ' The input class's Z and M awareness is applied to every output geometry, so the new
            ' shapes match the input class's flags and not whatever the source geometries carry.
            Dim bOutZaware As Boolean = GeoHelpers.IsZAware(pInFC)
            Dim bOutMAware As Boolean = GeoHelpers.IsMAware(pInFC)
            Dim dInXYTolUnits As Double = GeoHelpers.GetXYTolerance(pInFC)
            Dim lPrecision As Integer = GeoHelpers.ET_GetPrecisionFromFuzzy(dInXYTolUnits)
            Dim pInGeoDS As IGeoDataset = DirectCast(pInFC, IGeoDataset)
            Dim pInFCSpatialRef As ISpatialReference = pInGeoDS.SpatialReference

            ' The output path is computed once and passed to InsertFeature for every written
            ' feature.
            Dim sOutFCPath As String = WorkspaceHelpers.GetOutputPath(sOutFName)
            'IN0417
            Dim pOutFields As System.Collections.Generic.Dictionary(Of String, String) = New System.Collections.Generic.Dictionary(Of String, String)
            ' pOutFields starts empty and is shared by reference with InsertFeature below.
            ' Whatever CreateOutputFeatureClass puts into it is the field mapping used for every
            ' insert.
            pOutFClass = WorkspaceHelpers.CreateOutputFeatureClass(pInFC, sOutFName, EmbeddedResources.GetString(45595), sStatus, pOutFields, pInFCSpatialRef, False, False)

            ' A Nothing result from class creation ends the function with Nothing and no further
            ' message from this code.
            If (pOutFClass Is Nothing) Then
                ET_PolylinesToMultipoints = Nothing
                Exit Function
            End If

            ' FindField returns -1 when the named field is absent. The index is passed to
            ' InsertFeature as it stands.
            Dim lItemRef_ORIG As Integer = pOutFClass.FindField(EmbeddedResources.GetString(46617))
            lCurrentStep = 1
            ' FeatureCount with no filter counts every feature. The count is the progress total
            ' and the input to the step size.
            Dim lFCount As Integer = pInFC.FeatureCount(Nothing)
            Dim sMsg As String = EmbeddedResources.GetString(55143)
            Dim sTitle As String = EmbeddedResources.GetString(55228)
            ' Progress updates and cancel checks happen only where lFCtr Mod lStep is 0. For
            ' example, with lStep 100 and 250 features they happen at counters 0, 100 and 200,
            ' which gives three steps.
            Dim lStep As Integer = GeoHelpers.ET_GetStep(lFCount)
            bFlag = PolygonTools.ET_InitializeProgDialog(pProgressDialog2, pStepProgressor, pTracCancel, lFCount, lStep, _
                                                sMsg, sTitle, True)
            'Prepare for writing new features
            lCurrentStep = 2
            ' The search cursor has no filter and does not recycle, so each NextFeature returns
            ' its own feature object. The buffered insert cursor and the single feature buffer are
            ' reused for every output feature.
            pSearchCursor = pInFC.Search(Nothing, False)
            pFeat = pSearchCursor.NextFeature
            pInsertCursor = pOutFClass.Insert(True)
            pFeatBuffer = pOutFClass.CreateFeatureBuffer
            Dim lFCtr As Integer = 0
            'Loop through input polylines
            Do Until pFeat Is Nothing
                If ((lFCtr Mod lStep) = 0) Then    'update progress bar
                    pStepProgressor.Message = CStr(lFCtr) & EmbeddedResources.GetString(47307) & lFCount & EmbeddedResources.GetString(47316)
                    ' The cancel check sits before the current feature is converted. If the user
                    ' cancels, the feature at this counter is not written, and up to lStep-1
                    ' earlier features may be processed after the request was made.
                    bFlag = pTracCancel.Continue
                    pStepProgressor.Step()
                    If Not bFlag Then
                        Exit Do
                    End If
                End If

                Dim pInPolyline As IPolyline = CType(pFeat.Shape, IPolyline)
                ' An empty polyline writes no output feature but still advances the counter, so
                ' progress counts input features, not outputs.
                If Not pInPolyline.IsEmpty Then
                    pPnts = New ESRI.ArcGIS.Geometry.Multipoint
                    ' The multipoint receives every vertex of every path in stored order, and this
                    ' code removes no duplicates. For example, a two-part polyline with 3 and 4
                    ' vertices becomes a multipoint of 7 points, even where the parts share an
                    ' endpoint.
                    pPnts.AddPointCollection(CType(pInPolyline, IPointCollection))
                    pOutZAware = CType(pPnts, IZAware)
                    ' Awareness is set after the points are added, so the final flags follow the
                    ' input class.
                    pOutZAware.ZAware = bOutZaware
                    Dim pOutMAware As IMAware = CType(pPnts, IMAware)
                    pOutMAware.MAware = bOutMAware

                    'add FeatureAtributes and shape to Buffer
                    Call WorkspaceHelpers.InsertFeature(pInsertCursor, pFeatBuffer, _
                            pFeat, CType(pPnts, IGeometry), lItemRef_ORIG, pOutFields, sOutFCPath)
                End If
                'next input feature
                lFCtr = lFCtr + 1
                ' The counter increments before the next fetch. The loop ends when NextFeature
                ' returns Nothing.
                pFeat = pSearchCursor.NextFeature
            Loop
            'do not insert last FeatureBuffer if cancelled 
            If Not bFlag Then
                ' bFlag is False only after a cancel. Features already inserted are not removed
                ' here, yet the caller gets Nothing.
                bRes = InputDialogs.ShowMessage(EmbeddedResources.GetString(47355), EmbeddedResources.GetString(55092), False)
                ET_PolylinesToMultipoints = Nothing
                Exit Function
            End If
            ' The output class is returned only when the loop ran to the end without a cancel.
            ET_PolylinesToMultipoints = pOutFClass
        Catch ex As Exception
            Dim msg As String = Err.Description
            ' The exception is not rethrown. The user sees the error text with the step number in
            ' the title, and the caller only gets Nothing.
            bRes = InputDialogs.ShowMessage(msg, EmbeddedResources.GetString(55257) & CStr(lCurrentStep), False)
            Err.Description = msg
            ET_PolylinesToMultipoints = Nothing
        Finally
            ' Finally also runs after each Exit Function inside Try, so the cursors and buffer are
            ' released and the progress dialog is closed on success, cancel, early exit and error
            ' alike.
            GeoHelpers.ET_ReleaseCOMObject(CObj(pInsertCursor))
            GeoHelpers.ET_ReleaseCOMObject(CObj(pFeatBuffer))
            GeoHelpers.ET_ReleaseCOMObject(CObj(pSearchCursor))
            bFlag = PolygonTools.ET_FinalizeProgDialog(pProgressDialog2, pStepProgressor, pTracCancel)
        End Try
    End Function


    'ET_PolygonsToPolylines - very basic version
    Public Function ET_PolygonsToPolylinesBasic(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sStatus As String) As IFeatureClass
        'input polygons
        'output Polylines
        Dim pProgressDialog2 As IProgressDialog2 = Nothing
        ' The same locals-before-Try pattern is used so that Finally can clean up after any
        ' failure.
        Dim pStepProgressor As IStepProgressor = Nothing
        Dim pTracCancel As ITrackCancel = Nothing
        Dim bFlag As Boolean
        Dim bRes As Boolean

        ET_PolygonsToPolylinesBasic = Nothing

        Dim pOutFClass As IFeatureClass = Nothing
        Dim pInsertCursor As ESRI.ArcGIS.Geodatabase.IFeatureCursor = Nothing
        Dim pFeatBuffer As IFeatureBuffer = Nothing
        Dim pSearchCursor As IFeatureCursor = Nothing
        Dim pFeat As IFeature = Nothing
        Dim pOutZAware As IZAware = Nothing

        Dim lCurrentStep As Long = 0
        Try
            'Check arguments

            If (pInFC.ShapeType <> ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon) Then
                ' Only polygon classes are accepted. Other types get a message and a Nothing
                ' result.
                bRes = InputDialogs.ShowMessage(EmbeddedResources.GetString(55314), _
                             EmbeddedResources.GetString(55375), False)
                ET_PolygonsToPolylinesBasic = Nothing
                Exit Function
            End If

            Dim bOutZaware As Boolean = GeoHelpers.IsZAware(pInFC)
            Dim bOutMAware As Boolean = GeoHelpers.IsMAware(pInFC)
            Dim dInXYTolUnits As Double = GeoHelpers.GetXYTolerance(pInFC) 'Fuzzy
            Dim lPrecision As Integer = GeoHelpers.ET_GetPrecisionFromFuzzy(dInXYTolUnits)
            Dim pInGeoDS As IGeoDataset = DirectCast(pInFC, IGeoDataset)
            Dim pInFCSpatialRef As ISpatialReference = pInGeoDS.SpatialReference

            Dim sOutFCPath As String = WorkspaceHelpers.GetOutputPath(sOutFName)

            'IN0417
            Dim pOutFields As System.Collections.Generic.Dictionary(Of String, String) = New System.Collections.Generic.Dictionary(Of String, String)
            ' The output class is created with a different resource key than the multipoint
            ' conversion. The empty pOutFields dictionary is shared with InsertFeature the same
            ' way as above.
            pOutFClass = WorkspaceHelpers.CreateOutputFeatureClass(pInFC, sOutFName, EmbeddedResources.GetString(8271), sStatus, pOutFields, pInFCSpatialRef, False, False)
            If (pOutFClass Is Nothing) Then
                ET_PolygonsToPolylinesBasic = Nothing
                Exit Function
            End If

            Dim lItemRef_ORIG As Integer = pOutFClass.FindField(EmbeddedResources.GetString(46617))
            lCurrentStep = 1

            Dim lFCount As Integer = pInFC.FeatureCount(Nothing)
            Dim sMsg As String = EmbeddedResources.GetString(55430)
            Dim sTitle As String = EmbeddedResources.GetString(55228)
            Dim lStep As Integer = GeoHelpers.ET_GetStep(lFCount)
            bFlag = PolygonTools.ET_InitializeProgDialog(pProgressDialog2, pStepProgressor, pTracCancel, lFCount, lStep, _
                                                sMsg, sTitle, True)
            'Prepare for writing new features
            lCurrentStep = 2

            pSearchCursor = pInFC.Search(Nothing, False)
            pFeat = pSearchCursor.NextFeature
            pInsertCursor = pOutFClass.Insert(True)
            pFeatBuffer = pOutFClass.CreateFeatureBuffer
            Dim lFCtr As Integer = 0

            'Loop through input polygons
            Do Until pFeat Is Nothing
                ' Progress and cancellation follow the same lStep rule as the polyline converter,
                ' checked before the current polygon is converted.
                If ((lFCtr Mod lStep) = 0) Then    'update progress bar
                    pStepProgressor.Message = CStr(lFCtr) & EmbeddedResources.GetString(47307) & lFCount & EmbeddedResources.GetString(47316)
                    bFlag = pTracCancel.Continue
                    pStepProgressor.Step()
                    If Not bFlag Then
                        Exit Do
                    End If
                End If

                ' A polygon's shape is rebuilt into a collection of polygons from its rings before
                ' conversion, rather than converted directly.
                Dim pInPoly As IPolygon = CType(pFeat.Shape, IPolygon)
                '7/8/05
                If Not pInPoly.IsEmpty Then
                    'created Simple but dirty rings. recreate and check
                    Dim pPolygons As IGeometryCollection = PolygonConversion.ET_PolygonsFromPolygonRings(pInPoly, True)
                    ' Each non-empty polygon in the collection becomes its own output polyline,
                    ' each carrying the attributes of the same source feature. For example, a
                    ' shape rebuilt into 3 polygons writes 3 output features, and one rebuilt into
                    ' 0 writes none.
                    For lPoly As Integer = 0 To pPolygons.GeometryCount - 1
                        Dim pOutPoly As IPolygon = CType(pPolygons.Geometry(lPoly), IPolygon)
                        If Not pOutPoly.IsEmpty Then
                            ' The polygon boundary is turned into a polyline by
                            ' ET_PolylineFromPolygonKeepZ. Z and M awareness are then forced to
                            ' match the input class.
                            Dim pOutPolyline As IPolyline = PolygonConversion.ET_PolylineFromPolygonKeepZ(pOutPoly, True)
                            'set aware status
                            pOutZAware = CType(pOutPolyline, IZAware)
                            pOutZAware.ZAware = bOutZaware
                            Dim pOutMAware As IMAware = CType(pOutPolyline, IMAware)
                            pOutMAware.MAware = bOutMAware

                            'add FeatureAtributes and shape to Buffer
                            WorkspaceHelpers.InsertFeature(pInsertCursor, pFeatBuffer, _
                                    pFeat, pOutPolyline, lItemRef_ORIG, pOutFields, sOutFCPath)
                        End If
                    Next lPoly
                End If
                'next input feature
                lFCtr = lFCtr + 1
                ' The counter increments once per input feature, not per written polyline, so the
                ' progress total stays comparable to FeatureCount.
                pFeat = pSearchCursor.NextFeature
            Loop

            'do not insert last FeatureBuffer if cancelled 
            If Not bFlag Then
                ' A cancel returns Nothing while leaving the already written polylines in the
                ' output class.
                bRes = InputDialogs.ShowMessage(EmbeddedResources.GetString(47355), EmbeddedResources.GetString(55375), False)
                ET_PolygonsToPolylinesBasic = Nothing
                Exit Function
            End If
            ET_PolygonsToPolylinesBasic = pOutFClass
        Catch ex As Exception
            Dim sMsg As String = Err.Description
            bRes = InputDialogs.ShowMessage(sMsg, EmbeddedResources.GetString(55509) & CStr(lCurrentStep), False)
            Err.Description = sMsg
            ET_PolygonsToPolylinesBasic = Nothing
        Finally
            GeoHelpers.ET_ReleaseCOMObject(CObj(pInsertCursor))
            GeoHelpers.ET_ReleaseCOMObject(CObj(pFeatBuffer))
            GeoHelpers.ET_ReleaseCOMObject(CObj(pSearchCursor))
            ' The same cleanup order is used: insert cursor, then buffer, then search cursor, and
            ' finally the progress dialog.
            bFlag = PolygonTools.ET_FinalizeProgDialog(pProgressDialog2, pStepProgressor, pTracCancel)
        End Try
    End Function

    'ET_MultipointsToPolylines
    Public Function ET_MultipointsToPolylines(ByVal pInFC As ESRI.ArcGIS.Geodatabase.IFeatureClass, ByVal sOutFName As String, ByVal sStatus As String) As IFeatureClass
        Dim pProgressDialog2 As IProgressDialog2 = Nothing
        Dim pStepProgressor As IStepProgressor = Nothing
        Dim pTracCancel As ITrackCancel = Nothing
        Dim bFlag As Boolean
        Dim bOK As Boolean

        ET_MultipointsToPolylines = Nothing

        Dim pOutFClass As IFeatureClass = Nothing
        Dim pInsertCursor As ESRI.ArcGIS.Geodatabase.IFeatureCursor = Nothing
        Dim pFeatBuffer As IFeatureBuffer = Nothing
        Dim pSearchCursor As IFeatureCursor = Nothing
        Dim pFeat As IFeature = Nothing
        Dim pOutPolyLine As IPolyline = Nothing
        Dim pOutZAware As IZAware = Nothing
        Dim pPnts As IPointCollection = Nothing

        Dim lCurrentStep As Long = 0
        Try
            'Check arguments

            If (pInFC.ShapeType <> ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryMultipoint) Then
                bOK = InputDialogs.ShowMessage(EmbeddedResources.GetString(55570), EmbeddedResources.GetString(55637), False)
                ET_MultipointsToPolylines = Nothing
                Exit Function
            End If

            Dim bOutZaware As Boolean = GeoHelpers.IsZAware(pInFC)
            Dim bOutMAware As Boolean = GeoHelpers.IsMAware(pInFC)
            Dim dInXYTolUnits As Double = GeoHelpers.GetXYTolerance(pInFC) 'Fuzzy
            Dim lPrecision As Integer = GeoHelpers.ET_GetPrecisionFromFuzzy(dInXYTolUnits)
            Dim pInGeoDS As IGeoDataset = DirectCast(pInFC, IGeoDataset)
            Dim pInFCSpatialRef As ISpatialReference = pInGeoDS.SpatialReference

            Dim sOutFCPath As String = WorkspaceHelpers.GetOutputPath(sOutFName)
            'IN0417
            Dim pOutFields As System.Collections.Generic.Dictionary(Of String, String) = New System.Collections.Generic.Dictionary(Of String, String)
            ' The output class is created the same way as in the polygon converter, with the
            ' shared field dictionary and the input's spatial reference.
            pOutFClass = WorkspaceHelpers.CreateOutputFeatureClass(pInFC, sOutFName, EmbeddedResources.GetString(8271), sStatus, pOutFields, pInFCSpatialRef, False, False)
            If (pOutFClass Is Nothing) Then
                ET_MultipointsToPolylines = Nothing
                Exit Function
            End If

            Dim lItemRef_ORIG As Integer = pOutFClass.FindField(EmbeddedResources.GetString(46617))
            lCurrentStep = 1
            Dim lFCount As Integer = pInFC.FeatureCount(Nothing)
            Dim sMsg As String = EmbeddedResources.GetString(55688)
            Dim sTitle As String = EmbeddedResources.GetString(55228)
            Dim lStep As Integer = GeoHelpers.ET_GetStep(lFCount)
            bFlag = PolygonTools.ET_InitializeProgDialog(pProgressDialog2, pStepProgressor, pTracCancel, lFCount, _
                                            lStep, sMsg, sTitle, True)
            'Prepare for writing new features
            lCurrentStep = 2

            pSearchCursor = pInFC.Search(Nothing, False)
            pFeat = pSearchCursor.NextFeature
            pInsertCursor = pOutFClass.Insert(True)
            pFeatBuffer = pOutFClass.CreateFeatureBuffer
            Dim lFCtr As Integer = 0

            'Loop through input Multipoints
            Do Until pFeat Is Nothing
                ' The cancel check and progress step happen every lStep features, before the
                ' current multipoint is processed.
                If ((lFCtr Mod lStep) = 0) Then    'update progress bar
                    pStepProgressor.Message = CStr(lFCtr) & EmbeddedResources.GetString(47307) & lFCount & EmbeddedResources.GetString(47316)
                    bFlag = pTracCancel.Continue
                    pStepProgressor.Step()
                    If Not bFlag Then
                        Exit Do
                    End If
                End If

                Dim pInMultipoint As IMultipoint = CType(pFeat.Shape, IMultipoint)
                ' Empty multipoints are skipped but still counted.
                If Not pInMultipoint.IsEmpty Then
                    pPnts = New ESRI.ArcGIS.Geometry.Polyline
                    ' The multipoint's points are joined into a polyline in their stored order, so
                    ' the line visits them exactly as stored. For example, a multipoint of 4
                    ' points gives a polyline of 4 vertices with 3 segments.
                    pPnts.AddPointCollection(CType(pInMultipoint, IPointCollection))
                    pOutPolyLine = CType(pPnts, IPolyline)

                    pOutZAware = CType(pOutPolyLine, IZAware)
                    ' Awareness is applied to the finished polyline, overriding what the copied
                    ' points carried.
                    pOutZAware.ZAware = bOutZaware
                    Dim pOutMAware As IMAware = CType(pOutPolyLine, IMAware)
                    pOutMAware.MAware = bOutMAware

                    'add FeatureAtributes and shape to Buffer
                    WorkspaceHelpers.InsertFeature(pInsertCursor, pFeatBuffer, _
                            pFeat, pOutPolyLine, lItemRef_ORIG, pOutFields, sOutFCPath)
                End If
                'next input feature
                lFCtr = lFCtr + 1
                ' The loop advances even when nothing was written for this feature.
                pFeat = pSearchCursor.NextFeature
            Loop
            'do not insert last FeatureBuffer if cancelled
            If Not bFlag Then
                ' A cancel shows a message and returns Nothing, though the inserted polylines stay
                ' in the output class.
                bOK = InputDialogs.ShowMessage(EmbeddedResources.GetString(47355), EmbeddedResources.GetString(55637), False)
                ET_MultipointsToPolylines = Nothing
                Exit Function
            End If
            ET_MultipointsToPolylines = pOutFClass
        Catch ex As Exception

            Dim sMsg As String = Err.Description
            ' The error title carries lCurrentStep. Unlike the other two converters, the dialog's
            ' return value is discarded.
            Call InputDialogs.ShowMessage(sMsg, EmbeddedResources.GetString(55773) & CStr(lCurrentStep), False)
            Err.Description = sMsg
            ET_MultipointsToPolylines = Nothing
        Finally
            ' Cleanup matches the other two converters, so the cursors are released and the dialog
            ' is closed whether or not the conversion finished.
            GeoHelpers.ET_ReleaseCOMObject(CObj(pInsertCursor))
            GeoHelpers.ET_ReleaseCOMObject(CObj(pFeatBuffer))
            GeoHelpers.ET_ReleaseCOMObject(CObj(pSearchCursor))
            bFlag = PolygonTools.ET_FinalizeProgDialog(pProgressDialog2, pStepProgressor, pTracCancel)

        End Try
    End Function

#End Region

End Module
End Namespace
