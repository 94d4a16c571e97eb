' Generates point and table outputs from an input feature class: random points inside polygons,
' random points along polylines, a spatial join, and a copy of each input feature carrying the
' distance to, and ID of, its closest feature in a second class. The two random-point functions
' and the closest-distance function share one pattern: validate type, license and counts, create
' the output class through WorkspaceHelpers, add extra fields, then walk a search cursor and write
' rows through one buffered insert cursor and a reused feature buffer. Per-feature warnings from
' the point generators are grouped by message text and shown once the loop ends. The join function
' only translates options and delegates to DataElementHelpers. Failures show a dialog and return
' Nothing, and the cursor-based functions release their cursors and close the progress dialog in
' Finally.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Framework
Imports System.Runtime.InteropServices

Imports GeoWizardsInterop

Namespace GeoTools
Partial Module SpatialTools
    ''' <summary>
    ''' Returns a new point feature class holding random points inside each input polygon, or
    ''' Nothing after any validation failure, cancellation or error. The count per polygon comes
    ''' from the numeric field sValueField, or from lNumberPoints when the lowercased sValueField
    ''' equals resource 57212. In both cases it is capped at lMaxPoints. dMinDistanceFromBoundary
    ''' and the precision derived from the input's XY tolerance are passed to ET_PolygonRandomPoints
    ''' with each polygon.
    ''' </summary>
    Function ET_RandomPointsInPolygons(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sValueField As String, ByVal lNumberPoints As Long, Optional ByVal dMinDistanceFromBoundary As Double = 0.0, _
                                       Optional ByVal lMaxPoints As Long = 500, Optional ByVal sMessage As String = "") As IFeatureClass
        ' Set first so that every Exit Function before the final assignment returns Nothing.
        ET_RandomPointsInPolygons = Nothing
        ' Stage marker. The Catch block appends its current value to the error dialog title, so it
        ' shows which stage threw. Keep it updated when stages are added.
        Dim lStep As Long
        ' Holds the result of ITrackCancel.Continue, so True means keep going and False means the
        ' user stopped the run.
        Dim Cancel As Boolean
        Dim pRandomPointsFC As IFeatureClass = Nothing
        ' The cursors, the buffer and the progress objects are declared outside Try so that
        ' Finally can release them on every path, including early exits.
        Dim pFCursor As IFeatureCursor = Nothing
        Dim pFBuffer As IFeatureBuffer = Nothing
        Dim pICursor As IFeatureCursor = Nothing
        Dim pPDialog As IProgressDialog2 = Nothing
        Dim pStepProgressor As IStepProgressor = Nothing
        Dim pTrackCancel As ITrackCancel = Nothing

        ' An Exit Function anywhere inside this Try still runs the Finally block.
        Try
            'Test for valid input 
            If pInFC.ShapeType <> esriGeometryType.esriGeometryPolygon Then
                InputDialogs.ShowMessage(EmbeddedResources.GetString(56871), EmbeddedResources.GetString(56950), False)
                Exit Function
            End If

            Dim sOutWorkspaceType As String
            ' Maps each warning text returned by the point generator to the OIDs of the features
            ' that produced it. For example, the same text from OIDs 3 and 7 gives one entry
            ' holding 3, the separator from resource 48100, then 7.
            Dim sOrigNonSpatialIDCodes As Dictionary(Of String, String)
            sOrigNonSpatialIDCodes = New Dictionary(Of String, String)

            'Check the license
            Dim pETGWGeneralExt As New WGTEGeneralFRClass
            Dim boolGetAltLicese As Boolean
            Dim sProduct As String = String.Empty
            Dim sReason As String = String.Empty
            ' When IsLicensed returns False, inputs of more than 100 features are refused below.
            ' sProduct and sReason are filled by the call but not read here.
            boolGetAltLicese = pETGWGeneralExt.IsLicensed(sProduct, sReason)
            lStep = 1

            'Check output format
            sOutWorkspaceType = WorkspaceHelpers.GetWorkspaceType(sOutFName)

            ' Filled by CreateOutputFeatureClass and extended below with the coordinate field
            ' names, then passed to InsertFeature with every output row.
            Dim pFieldMappings As Dictionary(Of String, String)
            pFieldMappings = New Dictionary(Of String, String)

            Dim lFCount As Integer
            lFCount = pInFC.FeatureCount(Nothing)

            'Check for trial version
            If Not boolGetAltLicese Then
                'Test input counts
                If lFCount > 100 Then
                    ' The function ends here returning Nothing, without showing a dialog.
                    sMessage = EmbeddedResources.GetString(56048)
                    Exit Function
                End If
            End If

            If lFCount = 0 Then
                'no features to process
                Call InputDialogs.ShowMessage(EmbeddedResources.GetString(57001), EmbeddedResources.GetString(56950), False)

                Exit Function
            End If

            Dim iPrecision As Integer
            Dim dFuzzyFactor As Double

            ' The input's XY tolerance is turned into a precision value that the generator
            ' receives with each polygon.
            dFuzzyFactor = GeoHelpers.GetXYTolerance(pInFC)
            iPrecision = GeoHelpers.ET_GetPrecisionFromFuzzy(dFuzzyFactor)
            lStep = 2

            Dim pGeoDS As IGeoDataset
            ' Feature classes implement IGeoDataset, so this cast is how the spatial reference is
            ' read. The output class is created with that same reference.
            pGeoDS = pInFC

            Dim pSR As ISpatialReference
            pSR = pGeoDS.SpatialReference

            Dim sTypeField, sTypeFieldLong As String
            sTypeField = EmbeddedResources.GetString(57084)
            sTypeFieldLong = EmbeddedResources.GetString(57171)

            Dim iStep As Integer
            iStep = GeoHelpers.ET_GetStep(lFCount)

            'Set up output FC
            pRandomPointsFC = WorkspaceHelpers.CreateOutputFeatureClass(pInFC, sOutFName, EmbeddedResources.GetString(16487), EmbeddedResources.GetString(51940), pFieldMappings, pSR, False, False)
            ' CreateOutputFeatureClass yields Nothing when it cannot build the class, and the
            ' function then returns Nothing.
            If pRandomPointsFC Is Nothing Then Exit Function

            lStep = 3

            'Add the coordinate fields if not already there
            If pRandomPointsFC.FindField(EmbeddedResources.GetString(7064)) = -1 Then
                ' The X field (resource 7064) and the Y field (resource 7073) are added only when
                ' the output lacks them, so a class that already carries them is left unchanged.
                Call WorkspaceHelpers.AddFieldToClass(pRandomPointsFC, EmbeddedResources.GetString(7064), EmbeddedResources.GetString(6794), 14, 5, EmbeddedResources.GetString(6801), 0)
            End If

            If pRandomPointsFC.FindField(EmbeddedResources.GetString(7073)) = -1 Then
                Call WorkspaceHelpers.AddFieldToClass(pRandomPointsFC, EmbeddedResources.GetString(7073), EmbeddedResources.GetString(6794), 14, 5, EmbeddedResources.GetString(6801), 0)
            End If

            ' Each coordinate field name is mapped to itself. The ContainsKey guard avoids the
            ' exception Dictionary.Add throws on a duplicate key.
            If Not pFieldMappings.ContainsKey(EmbeddedResources.GetString(7064)) Then
                pFieldMappings.Add(EmbeddedResources.GetString(7064), EmbeddedResources.GetString(7064))
            End If
            If Not pFieldMappings.ContainsKey(EmbeddedResources.GetString(7073)) Then
                pFieldMappings.Add(EmbeddedResources.GetString(7073), EmbeddedResources.GetString(7073))
            End If

            'Get output field indexes
            Dim iOXField, iOYField, iOShapeLen As Integer
            ' Indexes are read after the fields are added. FindField returns -1 for a missing
            ' name, so iOShapeLen is -1 when the output has no field named by resource 46617.
            iOXField = pRandomPointsFC.FindField(EmbeddedResources.GetString(7064))
            iOYField = pRandomPointsFC.FindField(EmbeddedResources.GetString(7073))
            iOShapeLen = pRandomPointsFC.FindField(EmbeddedResources.GetString(46617))

            'Use a number or a field to get the number of points 
            Dim iValueF As Integer

            lStep = 4

            ' Any value other than the resource 57212 keyword is treated as a field name whose
            ' value sets the point count per feature.
            If LCase(sValueField) <> EmbeddedResources.GetString(57212) Then
                iValueF = pInFC.FindField(sValueField)
                If iValueF = -1 Then
                    InputDialogs.ShowMessage(EmbeddedResources.GetString(57251), EmbeddedResources.GetString(56950), False)
                    Exit Function
                End If
                Dim pNField As IField
                pNField = pInFC.Fields.Field(iValueF)

                ' In esriFieldType, SmallInteger, Integer, Single and Double are the first four
                ' members, so any type ordered after Double (string, date, OID, geometry and so
                ' on) is rejected.
                If pNField.Type > esriFieldType.esriFieldTypeDouble Then
                    InputDialogs.ShowMessage(EmbeddedResources.GetString(57300), EmbeddedResources.GetString(56950), False)
                    Exit Function
                End If
            ElseIf lNumberPoints <= 0 Then
                'no field selected and no valid number given
                InputDialogs.ShowMessage(EmbeddedResources.GetString(57363), EmbeddedResources.GetString(56950), False)

                Exit Function
            Else
                ' -1 tells the loop to keep the fixed lNumberPoints for every polygon instead of
                ' reading a field.
                iValueF = -1
            End If

            lStep = 5

            'Start the stepped progress bar 
            Cancel = PolygonTools.ET_InitializeProgDialog(pPDialog, pStepProgressor, pTrackCancel, lFCount, iStep, sTypeField, _
                                          sTypeFieldLong, True)

            ' Non-recycling search cursor over all features, since the filter is Nothing. pFeature
            ' is fetched once before the loop and advanced at the end of each pass.
            pFCursor = pInFC.Search(Nothing, False)
            Dim pFeature As IFeature
            pFeature = pFCursor.NextFeature
            ' Insert(True) opens a buffered insert cursor. The single feature buffer is reused for
            ' every point, so its X and Y values are overwritten before each insert.
            pICursor = pRandomPointsFC.Insert(True)
            pFBuffer = pRandomPointsFC.CreateFeatureBuffer

            lStep = 6
            Dim x As Integer
            x = 0

            'Setup return variable
            Dim sMessageLong As String = ""

            While Not (pFeature Is Nothing)
                ' Features without a geometry write nothing, but they still count toward x.
                If Not pFeature.Shape Is Nothing Then

                    'Get the polygon
                    Dim pFeaturePolygon As IPolygon4
                    ' The shape is assigned straight to IPolygon4. The ShapeType check at the
                    ' start is what makes this cast hold.
                    pFeaturePolygon = pFeature.Shape

                    'Get the required number of points in the polygon
                    If Not iValueF = -1 Then
                        ' A null field value yields zero points for this polygon.
                        If IsDBNull(pFeature.Value(iValueF)) = True Then
                            lNumberPoints = 0
                        Else
                            ' The field value is converted implicitly to Long, which rounds to
                            ' even. For example, 2.5 becomes 2 and 3.5 becomes 4.
                            lNumberPoints = pFeature.Value(iValueF)
                        End If
                    End If
                    'Restrict the max number of points created
                    If lNumberPoints > lMaxPoints Then lNumberPoints = lMaxPoints

                    'Update the progress bar
                    If x Mod iStep = 0 Then
                        ' Runs on the first feature and then on every iStep-th one; for example,
                        ' with iStep 10 it runs at x = 0, 10 and 20. Because this test sits inside
                        ' the shape check, features without a shape neither advance the bar nor
                        ' check for cancel.
                        pStepProgressor.Message = x & EmbeddedResources.GetString(47307) & lFCount & EmbeddedResources.GetString(47316)
                        'cancel check
                        Cancel = pTrackCancel.Continue()
                        pStepProgressor.Step()
                        If Cancel = False Then
                            Exit While
                        End If
                    End If


                    ' Zero or negative counts, including those from null field values, produce no
                    ' points.
                    If lNumberPoints > 0 Then

                        'Skip empty polygons
                        If Not pFeaturePolygon.IsEmpty Then

                            ' Cleared before each call so that a warning is attributed only to the
                            ' feature that produced it.
                            sMessageLong = ""
                            lStep = 63
                            ' ET_PolygonRandomPoints returns the generated points and may set
                            ' sMessageLong to a warning. A Nothing result is skipped below.
                            Dim pPointColl As IPointCollection = SpatialTools.ET_PolygonRandomPoints(pFeaturePolygon, lNumberPoints, sMessageLong, iPrecision, dMinDistanceFromBoundary)


                            If sMessageLong <> "" Then
                                If Not sOrigNonSpatialIDCodes.ContainsKey(sMessageLong) Then
                                    sOrigNonSpatialIDCodes.Add(sMessageLong, pFeature.OID.ToString)
                                Else
                                    sOrigNonSpatialIDCodes(sMessageLong) = _
                                        sOrigNonSpatialIDCodes(sMessageLong) & EmbeddedResources.GetString(48100) & pFeature.OID.ToString
                                End If
                            End If

                            lStep = 64


                            If Not (pPointColl Is Nothing) Then

                                Dim ipointColl As Integer
                                Dim pPoint As IPoint
                                For ipointColl = 0 To pPointColl.PointCount - 1
                                    pPoint = pPointColl.Point(ipointColl)
                                    ' The X and Y attributes are set on the shared buffer before
                                    ' InsertFeature, which also receives the source feature for
                                    ' attribute copying and the point as the geometry.
                                    pFBuffer.Value(iOXField) = pPoint.X
                                    pFBuffer.Value(iOYField) = pPoint.Y
                                    WorkspaceHelpers.InsertFeature(pICursor, pFBuffer, pFeature, pPoint, iOShapeLen, pFieldMappings, sOutWorkspaceType)

                                Next
                            End If


                        End If
                    End If
                End If
                ' x counts every feature read, with or without a shape, and feeds the progress
                ' message and the step test.
                x = x + 1
                pFeature = pFCursor.NextFeature
            End While

            lStep = 8

            ' When the user cancelled, the result stays Nothing. The output class already created
            ' is left in place but is not returned.
            If Cancel = False Then
                InputDialogs.ShowMessage("The operation was cancelled.", EmbeddedResources.GetString(56950), False)

                Exit Function
            End If

            ' One dialog is shown for each distinct warning text, listing the OIDs that produced
            ' it.
            If sOrigNonSpatialIDCodes.Count > 0 Then
                Dim sKey As String
                For Each sKey In sOrigNonSpatialIDCodes.Keys
                    Call InputDialogs.ShowMessage(sKey & EmbeddedResources.GetString(56697) & sOrigNonSpatialIDCodes(sKey), EmbeddedResources.GetString(56950), False)
                Next
            End If

            ET_RandomPointsInPolygons = pRandomPointsFC
        Catch ex As Exception
            ' Err.Description is shown together with GeoHelpers.GetErrorInfo, and lStep is
            ' appended to the title to locate the failing stage.
            InputDialogs.ShowMessage(Err.Description & GeoHelpers.GetErrorInfo(), EmbeddedResources.GetString(57497) & lStep, False)

            ET_RandomPointsInPolygons = Nothing
            Exit Function


        Finally
            ' Runs after success, cancellation, early exits and errors alike. Cursors declared as
            ' Nothing are passed here too when an exit happened before they were opened.
            GeoHelpers.ET_ReleaseCOMObject(pICursor)
            GeoHelpers.ET_ReleaseCOMObject(pFBuffer)
            GeoHelpers.ET_ReleaseCOMObject(pFCursor)

            ' Closes the progress dialog opened by ET_InitializeProgDialog. The return value only
            ' overwrites Cancel, which is not read afterwards.
            Cancel = PolygonTools.ET_FinalizeProgDialog(pPDialog, pStepProgressor, pTrackCancel)

        End Try
    End Function

    ''' <summary>
    ''' Returns a new point feature class with random points along each input polyline, or Nothing
    ''' on failure or cancellation. The flow matches ET_RandomPointsInPolygons. It differs in three
    ''' ways: it requires polyline input, it passes dMinDistanceFromStartEnd to
    ''' ET_PolylineRandomPoints, and it adds a third field (resource 57607) that records each
    ''' point's position along its line.
    ''' </summary>
    Function ET_RandomPointsOnPolylines(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sValueField As String, ByVal lNumberPoints As Long, Optional ByVal dMinDistanceFromStartEnd As Double = 0.0, _
                                           Optional ByVal lMaxPoints As Long = 500, Optional ByVal sMessage As String = "") As IFeatureClass
        ' Set first so that every early Exit Function returns Nothing.
        ET_RandomPointsOnPolylines = Nothing
        Dim lStep As Long
        Dim Cancel As Boolean
        Dim pRandomPointsFC As IFeatureClass = Nothing
        Dim pFCursor As IFeatureCursor = Nothing
        Dim pFBuffer As IFeatureBuffer = Nothing
        Dim pICursor As IFeatureCursor = Nothing
        Dim pPDialog As IProgressDialog2 = Nothing
        Dim pStepProgressor As IStepProgressor = Nothing
        Dim pTrackCancel As ITrackCancel = Nothing

        Try
            'Test for valid input 
            If pInFC.ShapeType <> esriGeometryType.esriGeometryPolyline Then
                InputDialogs.ShowMessage(EmbeddedResources.GetString(56871), EmbeddedResources.GetString(57554), False)

                Exit Function
            End If

            Dim sOutWorkspaceType As String
            Dim sOrigNonSpatialIDCodes As Dictionary(Of String, String)
            sOrigNonSpatialIDCodes = New Dictionary(Of String, String)

            'Check the license
            Dim pETGWGeneralExt As New WGTEGeneralFRClass
            Dim boolGetAltLicese As Boolean
            Dim sProduct As String = String.Empty
            Dim sReason As String = String.Empty
            ' Without a license, inputs above 100 features are refused below.
            boolGetAltLicese = pETGWGeneralExt.IsLicensed(sProduct, sReason)
            lStep = 1

            'Check output format
            sOutWorkspaceType = WorkspaceHelpers.GetWorkspaceType(sOutFName)

            Dim pFieldMappings As Dictionary(Of String, String)
            pFieldMappings = New Dictionary(Of String, String)

            Dim lFCount As Integer
            lFCount = pInFC.FeatureCount(Nothing)

            'Check for trial version
            If Not boolGetAltLicese Then
                'Test input counts
                If lFCount > 100 Then
                    sMessage = EmbeddedResources.GetString(56048)
                    Exit Function
                End If
            End If

            If lFCount = 0 Then
                'no features to process
                Call InputDialogs.ShowMessage(EmbeddedResources.GetString(57001), EmbeddedResources.GetString(57554), False)

                Exit Function
            End If

            Dim iPrecision As Integer
            Dim dFuzzyFactor As Double

            dFuzzyFactor = GeoHelpers.GetXYTolerance(pInFC)
            iPrecision = GeoHelpers.ET_GetPrecisionFromFuzzy(dFuzzyFactor)
            lStep = 2

            Dim pGeoDS As IGeoDataset
            pGeoDS = pInFC

            Dim pSR As ISpatialReference
            pSR = pGeoDS.SpatialReference

            Dim sTypeField, sTypeFieldLong As String
            sTypeField = EmbeddedResources.GetString(57084)
            sTypeFieldLong = EmbeddedResources.GetString(57171)

            Dim iStep As Integer
            iStep = GeoHelpers.ET_GetStep(lFCount)
            ' Created with the input's spatial reference. A Nothing result ends the function.
            pRandomPointsFC = WorkspaceHelpers.CreateOutputFeatureClass(pInFC, sOutFName, EmbeddedResources.GetString(16487), EmbeddedResources.GetString(51940), pFieldMappings, pSR, False, False)
            If pRandomPointsFC Is Nothing Then Exit Function

            lStep = 3
            'Add the output fields if not already there
            If pRandomPointsFC.FindField(EmbeddedResources.GetString(7064)) = -1 Then
                Call WorkspaceHelpers.AddFieldToClass(pRandomPointsFC, EmbeddedResources.GetString(7064), EmbeddedResources.GetString(6794), 14, 5, EmbeddedResources.GetString(6801), 0)
            End If

            If pRandomPointsFC.FindField(EmbeddedResources.GetString(7073)) = -1 Then
                Call WorkspaceHelpers.AddFieldToClass(pRandomPointsFC, EmbeddedResources.GetString(7073), EmbeddedResources.GetString(6794), 14, 5, EmbeddedResources.GetString(6801), 0)

            End If

            ' The field that stores the distance along the line is added only when missing,
            ' alongside the X and Y fields.
            If pRandomPointsFC.FindField(EmbeddedResources.GetString(57607)) = -1 Then
                Call WorkspaceHelpers.AddFieldToClass(pRandomPointsFC, EmbeddedResources.GetString(57607), EmbeddedResources.GetString(6794), 14, 5, EmbeddedResources.GetString(6801), 0)
            End If
            'Get output field indexes
            Dim iOPointTypeF, iOXField, iOYField, iOShapeLen As Integer
            ' All four indexes are read after the fields are added. iOShapeLen is -1 when the
            ' output has no field named by resource 46617.
            iOPointTypeF = pRandomPointsFC.FindField(EmbeddedResources.GetString(57607))
            iOXField = pRandomPointsFC.FindField(EmbeddedResources.GetString(7064))
            iOYField = pRandomPointsFC.FindField(EmbeddedResources.GetString(7073))
            iOShapeLen = pRandomPointsFC.FindField(EmbeddedResources.GetString(46617))

            If Not pFieldMappings.ContainsKey(EmbeddedResources.GetString(7064)) Then
                pFieldMappings.Add(EmbeddedResources.GetString(7064), EmbeddedResources.GetString(7064))
            End If
            If Not pFieldMappings.ContainsKey(EmbeddedResources.GetString(7073)) Then
                pFieldMappings.Add(EmbeddedResources.GetString(7073), EmbeddedResources.GetString(7073))
            End If
            ' All three added fields map to themselves, so InsertFeature receives them with each
            ' row. The ContainsKey guard avoids duplicate-key exceptions.
            If Not pFieldMappings.ContainsKey(EmbeddedResources.GetString(57607)) Then
                pFieldMappings.Add(EmbeddedResources.GetString(57607), EmbeddedResources.GetString(57607))
            End If

            'Use a number or a field to get the number of points 
            Dim iValueF As Integer

            lStep = 4

            If LCase(sValueField) <> EmbeddedResources.GetString(57212) Then
                iValueF = pInFC.FindField(sValueField)
                If iValueF = -1 Then
                    InputDialogs.ShowMessage(EmbeddedResources.GetString(57251), EmbeddedResources.GetString(57554), False)
                    Exit Function
                End If
                Dim pNField As IField
                pNField = pInFC.Fields.Field(iValueF)

                ' Accepts only SmallInteger, Integer, Single and Double fields, the first four
                ' esriFieldType members.
                If pNField.Type > esriFieldType.esriFieldTypeDouble Then
                    InputDialogs.ShowMessage(EmbeddedResources.GetString(57300), EmbeddedResources.GetString(57554), False)
                    Exit Function
                End If
            ElseIf lNumberPoints <= 0 Then
                'no field selected and no valid number given
                InputDialogs.ShowMessage(EmbeddedResources.GetString(57363), EmbeddedResources.GetString(57554), False)


                Exit Function
            Else
                ' -1 tells the loop to keep the fixed lNumberPoints for every polyline.
                iValueF = -1
            End If

            lStep = 5

            'Start the stepped progress bar 
            Cancel = PolygonTools.ET_InitializeProgDialog(pPDialog, pStepProgressor, pTrackCancel, lFCount, iStep, sTypeField, _
                                          sTypeFieldLong, True)

            pFCursor = pInFC.Search(Nothing, False)
            Dim pFeature As IFeature
            pFeature = pFCursor.NextFeature
            ' One buffered insert cursor and one reused buffer serve all points of all features.
            pICursor = pRandomPointsFC.Insert(True)
            pFBuffer = pRandomPointsFC.CreateFeatureBuffer

            lStep = 6
            Dim x As Integer
            x = 0

            'Setup return variable
            Dim sMessageLong As String = ""

            While Not (pFeature Is Nothing)
                If Not pFeature.Shape Is Nothing Then

                    'Get the polyline feature
                    Dim pFeaturePolyline As IPolyline
                    pFeaturePolyline = pFeature.Shape

                    'Get the required number of points on the polyline
                    If Not iValueF = -1 Then
                        ' A null field value yields zero points for this line.
                        If IsDBNull(pFeature.Value(iValueF)) = True Then
                            lNumberPoints = 0
                        Else
                            lNumberPoints = pFeature.Value(iValueF)
                        End If
                    End If
                    'Restrict the max number of points created
                    If lNumberPoints > lMaxPoints Then lNumberPoints = lMaxPoints


                    'Update the progress bar
                    If x Mod iStep = 0 Then
                        ' Runs at x = 0 and every iStep-th feature after it. Features without a
                        ' shape skip this update and the cancel check.
                        pStepProgressor.Message = x & EmbeddedResources.GetString(47307) & lFCount & EmbeddedResources.GetString(47316)
                        'cancel check
                        Cancel = pTrackCancel.Continue()
                        pStepProgressor.Step()
                        If Cancel = False Then Exit While
                    End If


                    If lNumberPoints > 0 Then

                        'Skip empty polylines
                        If Not pFeaturePolyline.IsEmpty Then

                            ' Cleared before each call so that a warning is tied to the current
                            ' feature's OID only.
                            sMessageLong = ""
                            lStep = 63
                            ' Points come back keyed by a Double. The key is multiplied by the
                            ' line length below.
                            Dim pPoints As Dictionary(Of Double, IPoint) = SpatialTools.ET_PolylineRandomPoints(pFeaturePolyline, lNumberPoints, sMessageLong, iPrecision, dMinDistanceFromStartEnd)


                            If sMessageLong <> "" Then
                                If Not sOrigNonSpatialIDCodes.ContainsKey(sMessageLong) Then
                                    sOrigNonSpatialIDCodes.Add(sMessageLong, pFeature.OID.ToString)
                                Else
                                    sOrigNonSpatialIDCodes(sMessageLong) = _
                                        sOrigNonSpatialIDCodes(sMessageLong) & EmbeddedResources.GetString(48100) & pFeature.OID.ToString
                                End If
                            End If

                            ' Read once per feature and used as the multiplier for each point's
                            ' key.
                            Dim dFullDistance As Double = pFeaturePolyline.Length
                            lStep = 64

                            If Not (pPoints Is Nothing) Then

                                Dim dPointKey As Double
                                Dim pPoint As IPoint
                                For Each dPointKey In pPoints.Keys
                                    pPoint = pPoints(dPointKey)
                                    pFBuffer.Value(iOXField) = pPoint.X
                                    pFBuffer.Value(iOYField) = pPoint.Y
                                    ' For example, a key of 0.25 on a 200-unit line writes 50 to
                                    ' the field from resource 57607.
                                    pFBuffer.Value(iOPointTypeF) = dFullDistance * dPointKey
                                    WorkspaceHelpers.InsertFeature(pICursor, pFBuffer, pFeature, pPoint, iOShapeLen, pFieldMappings, sOutWorkspaceType)
                                Next

                            End If
                        End If
                    End If
                End If
                ' The cursor advances before x is incremented, so x equals the number of features
                ' already read when the next pass starts.
                pFeature = pFCursor.NextFeature
                x = x + 1
            End While

            lStep = 8

            ' After cancellation the result stays Nothing, and the created output class is not
            ' returned.
            If Cancel = False Then
                InputDialogs.ShowMessage("The operation was cancelled.", EmbeddedResources.GetString(57554), False)
                Exit Function
            End If

            If sOrigNonSpatialIDCodes.Count > 0 Then
                For Each sKey As String In sOrigNonSpatialIDCodes.Keys
                    Call InputDialogs.ShowMessage(sKey & EmbeddedResources.GetString(56697) & sOrigNonSpatialIDCodes(sKey), EmbeddedResources.GetString(57554), False)
                Next
            End If

            ET_RandomPointsOnPolylines = pRandomPointsFC
        Catch ex As Exception
            ' lStep is appended to the title so the failing stage shows in the dialog.
            InputDialogs.ShowMessage(Err.Description & GeoHelpers.GetErrorInfo(), EmbeddedResources.GetString(57628) & lStep, False)
            ET_RandomPointsOnPolylines = Nothing
            Exit Function
        Finally
            ' Releases the insert cursor, buffer and search cursor on every exit path, then closes
            ' the progress dialog.
            GeoHelpers.ET_ReleaseCOMObject(pICursor)
            GeoHelpers.ET_ReleaseCOMObject(pFBuffer)
            GeoHelpers.ET_ReleaseCOMObject(pFCursor)

            Cancel = PolygonTools.ET_FinalizeProgDialog(pPDialog, pStepProgressor, pTrackCancel)
        End Try
    End Function


    ''' <summary>
    ''' Translates sMatchOption into the match keyword the join needs for the default workspace
    ''' type, picks a join type from bLeftOuter, and returns the class built by
    ''' DataElementHelpers.SpatialJoinFeatureClasses, or Nothing on error or an unknown option.
    ''' sOperation passes through unchanged and defaults to JOIN_ONE_TO_ONE.
    ''' </summary>
    Function ET_SpatialJoin(ByVal pInFC As IFeatureClass, ByVal pJoinFC As IFeatureClass, ByVal sOutFName As String, ByVal sMatchOption As String, ByVal bLeftOuter As Boolean, ByVal dSearchTol As Double, Optional ByVal sOperation As String = "JOIN_ONE_TO_ONE") As IFeatureClass
        ' Never assigned here, so the error dialog title always ends in 0.
        Dim lStep As Integer
        Dim sOutFC As IFeatureClass = Nothing
        Dim sJoinType As String
        'Match option passed on to the join
        Dim sMatchO As String = String.Empty
        Dim sTProd As String

        Try
            'Get the Target Product
            sTProd = GeoHelpers.GetDefaultWorkspaceType()
            ' Only the first three characters of the default workspace type choose the mapping.
            ' The two branches differ only in how the options from resources 57709 and 44525 are
            ' translated.
            If Left(sTProd, 3) = EmbeddedResources.GetString(57687) Then
                ' sMatchOption is uppercased before matching, so the comparison ignores case.
                Select Case UCase(sMatchOption)
                    Case EmbeddedResources.GetString(57694)
                        sMatchO = EmbeddedResources.GetString(44510)
                    Case EmbeddedResources.GetString(57709)
                        sMatchO = EmbeddedResources.GetString(57709)
                    Case EmbeddedResources.GetString(53044)
                        sMatchO = EmbeddedResources.GetString(53044)
                    Case EmbeddedResources.GetString(44525)
                        sMatchO = EmbeddedResources.GetString(44546)
                    Case Else
                        ' An unrecognised option shows a dialog and returns Nothing before any
                        ' join is attempted.
                        InputDialogs.ShowMessage(EmbeddedResources.GetString(57722), EmbeddedResources.GetString(57761), False)

                        ET_SpatialJoin = Nothing
                        Exit Function
                End Select
            ElseIf Left(sTProd, 3) = EmbeddedResources.GetString(56760) Then
                Select Case UCase(sMatchOption)
                    Case EmbeddedResources.GetString(57694)
                        sMatchO = EmbeddedResources.GetString(44510)
                    Case EmbeddedResources.GetString(57709)
                        sMatchO = EmbeddedResources.GetString(57790)
                    Case EmbeddedResources.GetString(53044)
                        sMatchO = EmbeddedResources.GetString(53044)
                    Case EmbeddedResources.GetString(44525)
                        sMatchO = EmbeddedResources.GetString(44525)
                    Case Else
                        InputDialogs.ShowMessage(EmbeddedResources.GetString(57722), EmbeddedResources.GetString(57761), False)

                        ET_SpatialJoin = Nothing
                        Exit Function
                End Select
            End If

            ' True selects the join type from resource 57809; False selects the one from resource
            ' 57826.
            If bLeftOuter Then
                'Left Outer Join
                sJoinType = EmbeddedResources.GetString(57809)
            Else
                sJoinType = EmbeddedResources.GetString(57826)
            End If

            ' The helper receives the input and join classes, the output name, the translated
            ' match option, the join type, the search tolerance and the operation, and its result
            ' is returned directly.
            sOutFC = DataElementHelpers.SpatialJoinFeatureClasses(pInFC, pJoinFC, sOutFName, sMatchO, sJoinType, dSearchTol, sOperation)
            ET_SpatialJoin = sOutFC
        Catch ex As Exception
            InputDialogs.ShowMessage(Err.Description & GeoHelpers.GetErrorInfo(), EmbeddedResources.GetString(57849) & lStep, False)

            ET_SpatialJoin = Nothing
        End Try
    End Function


    ''' <summary>
    ''' Copies each input feature into a new class with two added fields: the distance to its
    ''' closest feature in pDistFC, and that feature's OID. Closest features come from
    ''' ET_ClosestDistanceBasic, keyed by input OID. Inputs with no match get -1 in both fields.
    ''' Returns Nothing on empty input, a license limit, mismatched spatial references, cancellation
    ''' or error.
    ''' </summary>
    Function ET_ClosestFeatureDistance(ByVal pInFC As IFeatureClass, ByVal pDistFC As IFeatureClass, ByVal sOutFName As String, ByVal searchTol As Double) As IFeatureClass

        ET_ClosestFeatureDistance = Nothing
        Dim pOutFC As IFeatureClass = Nothing
        Dim lStep As Long
        Dim Cancel As Boolean

        Dim sOutWorkspaceType As String
        'Check the license
        Dim pETExt As New WGTEGeneralFRClass
        Dim boolGetAltLicese As Boolean
        Dim sProduct As String = String.Empty
        Dim sReason As String = String.Empty
        ' This license check runs before Try, so an exception thrown here is not caught by this
        ' function.
        boolGetAltLicese = pETExt.IsLicensed(sProduct, sReason)
        Dim pPDialog As IProgressDialog2 = Nothing
        Dim pStepProgressor As IStepProgressor = Nothing
        Dim pTrackCancel As ITrackCancel = Nothing
        Dim pFCursor As IFeatureCursor = Nothing
        Dim pFBuffer As IFeatureBuffer = Nothing
        Dim pICursor As IFeatureCursor = Nothing

        Try
            'Check output format
            sOutWorkspaceType = WorkspaceHelpers.GetOutputPath(sOutFName)

            Dim pGeoDS, pGeoDS1 As IGeoDataset
            Dim pSR, pSR1 As ISpatialReference


            '1. Get the spatial references of the datasets 
            pGeoDS = pInFC
            pSR = pGeoDS.SpatialReference
            ' Both classes must contain features; either count being zero ends the function with a
            ' dialog.
            Dim iCheckCount As Integer = pInFC.FeatureCount(Nothing)
            If iCheckCount = 0 Then

                'no features to process
                Call InputDialogs.ShowMessage(EmbeddedResources.GetString(57884), EmbeddedResources.GetString(57979), False)

                ET_ClosestFeatureDistance = Nothing
                Exit Function
            End If

            Dim iJoinTotalCount As Integer = pDistFC.FeatureCount(Nothing)
            If iJoinTotalCount = 0 Then
                'no features to process
                Call InputDialogs.ShowMessage(EmbeddedResources.GetString(58030), EmbeddedResources.GetString(57979), False)
                ET_ClosestFeatureDistance = Nothing
                Exit Function
            End If

            If Not boolGetAltLicese Then

                'Test license level 
                If iCheckCount > 100 Or iJoinTotalCount > 100 Then
                    ' Without a license, the function stops when either class has more than 100
                    ' features.
                    Call InputDialogs.ShowMessage(EmbeddedResources.GetString(56048), EmbeddedResources.GetString(57979), False)
                    ET_ClosestFeatureDistance = Nothing
                    Exit Function
                End If
            End If

            '2. Check that the dataset spatial references match
            pGeoDS1 = pDistFC
            pSR1 = pGeoDS1.SpatialReference
            Dim bIsSame As Boolean
            ' Only the bIsSame output decides; differing spatial references end the function
            ' before any distances are computed.
            Dim bCmp As Boolean = GeoHelpers.ET_CompareSrefs(pSR, pSR1, bIsSame)
            If Not bIsSame Then
                Call InputDialogs.ShowMessage(EmbeddedResources.GetString(58131), EmbeddedResources.GetString(57979), False)
                ET_ClosestFeatureDistance = Nothing
                Exit Function
            End If

            Dim sDistField As String = EmbeddedResources.GetString(58226)
            Dim lTotalProcessed As Long = 0
            Dim sSearchField As String = EmbeddedResources.GetString(58311)

            Dim dictDist As Dictionary(Of Integer, IFeature)
            ' Expected to map each input OID to its closest feature within searchTol. A Nothing
            ' result is reported and ends the function, but an input OID missing from the
            ' dictionary is handled per feature below.
            dictDist = SpatialTools.ET_ClosestDistanceBasic(pInFC, pDistFC, sOutFName, searchTol, sDistField, sSearchField)
            If dictDist Is Nothing Then
                Call InputDialogs.ShowMessage(EmbeddedResources.GetString(58356), EmbeddedResources.GetString(57979), False)
                ET_ClosestFeatureDistance = Nothing
                Exit Function
            End If

            Dim sShapeField, sShapeJoin As String
            Dim pFieldMapDic As Dictionary(Of String, String)
            pFieldMapDic = New Dictionary(Of String, String)

            'Check transfer
            sShapeField = GeoHelpers.GetShapeFieldName(pInFC)
            sShapeJoin = GeoHelpers.GetShapeFieldName(pDistFC)

            ' The output keeps the input's Z and M awareness and spatial reference. pFieldMapDic
            ' is filled by this call and then passed to each insert.
            pOutFC = WorkspaceHelpers.CreateOutputFeatureClass(pInFC, sOutFName, sShapeField, EmbeddedResources.GetString(51940), pFieldMapDic, pSR, GeoHelpers.IsZAware(pInFC), GeoHelpers.IsMAware(pInFC))
            If pOutFC Is Nothing Then
                Exit Function
            End If

            'Add the distance and closest feature fields
            Call WorkspaceHelpers.AddFieldToClass(pOutFC, EmbeddedResources.GetString(58415), EmbeddedResources.GetString(6794), 16, 5, EmbeddedResources.GetString(6801), 0)
            ' The distance field (resource 58415) and the OID field (resource 58430) are added
            ' without first checking whether they exist.
            Call WorkspaceHelpers.AddFieldToClass(pOutFC, EmbeddedResources.GetString(58430), EmbeddedResources.GetString(46628), 8, 0, EmbeddedResources.GetString(6801), 0)


            Dim iOff, iOffJ As Integer
            iOff = pOutFC.FindField(EmbeddedResources.GetString(58415))
            iOffJ = pOutFC.FindField(EmbeddedResources.GetString(58430))

            ' Buffered insert cursor plus one reused buffer. Every row's shape, distance and OID
            ' are set before each insert.
            pICursor = pOutFC.Insert(True)
            pFBuffer = pOutFC.CreateFeatureBuffer

            pFCursor = pInFC.Search(Nothing, False)

            Dim pFeature As IFeature

            pFeature = pFCursor.NextFeature

            Dim sStatusMessage As String = EmbeddedResources.GetString(58451)
            Dim iStep As Integer

            iStep = GeoHelpers.ET_GetStep(iCheckCount)
            ' The progress bar is sized by the input count and steps every iStep features.
            Cancel = PolygonTools.ET_InitializeProgDialog(pPDialog, pStepProgressor, pTrackCancel, iCheckCount, iStep, sDistField, sStatusMessage, True)

            While Not pFeature Is Nothing

                'Update the progress bar periodically
                If lTotalProcessed Mod iStep = 0 Then
                    ' Here the check sits before the shape test, so features without a shape still
                    ' advance the bar and can trigger cancellation.
                    pStepProgressor.Message = lTotalProcessed & EmbeddedResources.GetString(47307) & iCheckCount & EmbeddedResources.GetString(47316)
                    'cancel check
                    Cancel = pTrackCancel.Continue()
                    pStepProgressor.Step()
                    If Cancel = False Then
                        Exit While
                    End If
                End If

                If Not pFeature.Shape Is Nothing Then

                    Dim pOrigGeom, pJoinGeom As IGeometry

                    ' ShapeCopy gives a separate geometry for the buffer rather than the feature's
                    ' own shape object.
                    pOrigGeom = pFeature.ShapeCopy

                    If Not pOrigGeom.IsEmpty Then
                        pFBuffer.Shape = pOrigGeom
                        Dim dDist As Double
                        Dim lSearchFID As Long
                        Dim pJoinCloseFeature As IFeature
                        Dim bDistFound As Boolean

                        ' Inputs with no entry in dictDist get a distance of -1 and a closest OID
                        ' of -1.
                        If Not dictDist.ContainsKey(pFeature.OID) Then
                            dDist = -1
                            lSearchFID = -1
                        Else
                            pJoinCloseFeature = dictDist(pFeature.OID)
                            pJoinGeom = pJoinCloseFeature.Shape
                            ' Preset to -2 before ET_GetDistHandle, so a value the helper leaves
                            ' unchanged stays distinguishable from the -1 that marks no match.
                            dDist = -2
                            bDistFound = PolygonConversion.ET_GetDistHandle(pOrigGeom, pJoinGeom, dDist)
                            lStep = 6
                            ' The OID of the closest feature is recorded alongside the measured
                            ' distance.
                            lSearchFID = pJoinCloseFeature.OID

                        End If

                        pFBuffer.Value(iOff) = dDist
                        pFBuffer.Value(iOffJ) = lSearchFID

                        ' -1 is passed as the shape-length field index, so no length field is
                        ' targeted for these rows.
                        Call WorkspaceHelpers.InsertFeature(pICursor, pFBuffer, pFeature, pOrigGeom, -1, pFieldMapDic, sOutWorkspaceType)
                    End If
                End If
                ' Counts every feature read, with or without a shape, for the progress message and
                ' the step test.
                lTotalProcessed = lTotalProcessed + 1
                pFeature = pFCursor.NextFeature
            End While

            ' Flush writes any rows still held by the buffered insert cursor before it is
            ' released.
            pICursor.Flush()
            GeoHelpers.ET_ReleaseCOMObject(pICursor)
            GeoHelpers.ET_ReleaseCOMObject(pFBuffer)
            ' Set to Nothing after release, so the Finally block receives Nothing for these two.
            pICursor = Nothing
            pFBuffer = Nothing
            ' The progress dialog is hidden before the cancellation message can appear.
            pPDialog.HideDialog()
            If Cancel = False Then
                Call InputDialogs.ShowMessage(EmbeddedResources.GetString(58480), EmbeddedResources.GetString(57979), False)
                ET_ClosestFeatureDistance = Nothing
                Exit Function
            End If
            ' Returned only when the loop finished without cancellation.
            ET_ClosestFeatureDistance = pOutFC

        Catch ex As Exception
            Call InputDialogs.ShowMessage(Err.Description & GeoHelpers.GetErrorInfo(), EmbeddedResources.GetString(58511) & lStep, False)
            ET_ClosestFeatureDistance = Nothing
            Exit Function
        Finally
            'Dispose of cursors
            GeoHelpers.ET_ReleaseCOMObject(pICursor)
            GeoHelpers.ET_ReleaseCOMObject(pFBuffer)
            GeoHelpers.ET_ReleaseCOMObject(pFCursor)
            ' Releases the search cursor and closes the progress dialog on every exit path,
            ' including errors thrown before the flush above.
            Cancel = PolygonTools.ET_FinalizeProgDialog(pPDialog, pStepProgressor, pTrackCancel)
        End Try

    End Function



End Module
End Namespace
