' Solves a facility location-allocation problem on two point feature classes. It chooses a
' requested number of facilities so that the summed straight-line distance from every customer to
' its nearest chosen facility is kept as low as a swap search can reach. ETN_Allocation reads both
' inputs into memory and builds a customer-by-facility distance matrix. It passes the matrix to
' ETN_LocationMain, which seeds a candidate set and repeatedly calls ETN_TryFacility to test
' single swaps, each scored by ETN_EvaluateCandidates. The customer and facility dictionaries are
' shared state: their integer keys are the row and column indices of the matrix, and the final
' assignment is read back from each customer's Center, Cost, AltX and AltY. ETN_Allocation then
' writes one link line per allocated customer and one summary point per used facility.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Framework
Imports AlviLor

Namespace GeoTools
Partial Module AllocationTools
    ''' <summary>
    ''' Returns the new link feature class, or Nothing when validation fails, the user cancels, the
    ''' licence limit is hit, the location search fails or an exception occurs; a second class named
    ''' by sOutFacFN receives the per-facility summary points. Only the licence-limit case reports
    ''' through sMessage; the other failures show a dialog. Distances are planar, in the units of
    ''' the facility layer's spatial reference, because customers are projected into it before the
    ''' matrix is built.
    ''' </summary>
    Public Function ETN_Allocation(ByVal pFacilityFC As IFeatureClass, ByVal pCustomersFC As IFeatureClass, _
    ByVal sOutFName As String, ByVal sOutFacFN As String, ByVal iNumberFacilities As Integer, _
    Optional ByVal sFacNameField As String = "", Optional ByVal sFacTypeField As String = "", _
    Optional ByVal sCustNameField As String = "", Optional ByVal dCutOff As Double = 1000000000, _
    Optional ByRef sMessage As String = "") As IFeatureClass

        ' A zero or negative cutoff is replaced by the same large value used elsewhere as the
        ' unset cost, so in practice no customer is filtered out by the cutoff test at the output
        ' stage.
        If dCutOff <= 0 Then
            dCutOff = 1000000000
        End If

        Dim WGTEGeneralFR1 As New GeoWizardsInterop.WGTEGeneralFRClass
        Dim lic As String = String.Empty
        Dim msg As String = String.Empty
        ' The licence state is only consulted after both inputs have been read; when it is false,
        ' runs with more than 100 customers or more than 100 facilities are refused.
        Dim state As Boolean = WGTEGeneralFR1.IsLicensed(lic, msg)

        Dim pOutFC As IFeatureClass
        Dim pFeatCur As IFeatureCursor = Nothing
        Dim inFeatureBuffer As IFeatureBuffer = Nothing
        Dim inFacCursor As IFeatureCursor = Nothing
        Dim inFacFeatureBuffer As IFeatureBuffer = Nothing
        Dim inCursor As IFeatureCursor = Nothing
        Dim pProgressDialog As IProgressDialog2 = Nothing
        Dim pStepProgressor As IStepProgressor = Nothing
        Dim pTrackCancel As ITrackCancel = Nothing
        ' Holds the most recent progress-dialog result, including the cancel check; each
        ' cancellable stage tests it after its loop and abandons the run when it is False.
        Dim lPDCurPos As Boolean
        Dim sMsgHeader As String
        Dim sMsgText As String
        ' Records the current stage number; the Catch block appends it to the error caption, so
        ' for example a value of 83 places the failure while a link line was being prepared.
        Dim lJob As Long = 0

        Try
            ' Check function's prerequisities
            ' 1) Make sure that facility layer is a point layer.
            If pFacilityFC.ShapeType <> esriGeometryType.esriGeometryPoint Then
                Call InputDialogs.ShowMessage(EmbeddedResources.GetString(63310), EmbeddedResources.GetString(63367), False)
                Return Nothing
            End If

            Dim iNAME As Integer
            Dim pFacilityGeoDS As IGeoDataset
            Dim pCustomersGeoDS As IGeoDataset
            Dim sCustName As String
            Dim iCName As Integer
            Dim pSpatialReference As ESRI.ArcGIS.Geometry.ISpatialReference
            Dim pCustSpatialRef As ESRI.ArcGIS.Geometry.ISpatialReference
            Dim iTYPE As Integer
            Dim iFact As Integer
            Dim iFalloff As Integer
            Dim iCustomers As Integer
            Dim iMaxDist As Integer
            Dim iTotDist As Integer

            ' FindField returns -1 for a field that is not found, so optional name and type fields
            ' that are absent fall back to the defaults used below.
            iNAME = pFacilityFC.FindField(sFacNameField)
            iTYPE = pFacilityFC.FindField(sFacTypeField)
            pFacilityGeoDS = pFacilityFC
            pSpatialReference = pFacilityGeoDS.SpatialReference

            ' 2) Make sure that the customer layer is a point layer.
            If pCustomersFC.ShapeType <> esriGeometryType.esriGeometryPoint Then
                Call InputDialogs.ShowMessage(EmbeddedResources.GetString(63310), EmbeddedResources.GetString(63367), False)
                Return Nothing
            End If

            iCName = pCustomersFC.FindField(sCustNameField)

            pCustomersGeoDS = pCustomersFC
            pCustSpatialRef = pCustomersGeoDS.SpatialReference
            ' The output workspace type decides which creation helper is used, both for the link
            ' class here and for the facility summary class later.
            Dim sDriver As String = WorkspaceHelpers.GetWorkspaceType(sOutFName)

            ' 3) Projections must be identical
            If Not GeoHelpers.IsSameSpatialReference(pSpatialReference, pCustSpatialRef) Then
                Call InputDialogs.ShowMessage(EmbeddedResources.GetString(63396), EmbeddedResources.GetString(63367), False)
                Return Nothing
            End If

            ' prerequisites are done - create output FC from inputs
            If sDriver = EmbeddedResources.GetString(45194) Then
                ' The link class takes the facility layer's spatial reference, which the check
                ' above has confirmed matches the customers' reference.
                pOutFC = WorkspaceHelpers.CreateEmptyFeatureClass(sOutFName, EmbeddedResources.GetString(63622), EmbeddedResources.GetString(8271), pSpatialReference, _
                    EmbeddedResources.GetString(51940), False, False, Nothing)
            Else
                pOutFC = WorkspaceHelpers.CreateEmptyFeatureClassOther(sOutFName, EmbeddedResources.GetString(63622), EmbeddedResources.GetString(8271), pSpatialReference, _
                    EmbeddedResources.GetString(51940), False, False, Nothing)
            End If

            Dim pOutGeoDS As IGeoDataset = pOutFC
            Dim pOutSpatialRef As ISpatialReference = pOutGeoDS.SpatialReference
            Dim iOCost As Integer
            Dim iOFacName As Integer
            Dim iOCustName As Integer
            Dim iOFacID As Integer
            Dim iOCustID As Integer

            ' Each output attribute is looked up first and only added when it is missing; after
            ' adding, the index is read again so that later writes use a valid position.
            iOCost = pOutFC.FindField(EmbeddedResources.GetString(58415))
            iOFacName = pOutFC.FindField(EmbeddedResources.GetString(63633))
            iOCustName = pOutFC.FindField(EmbeddedResources.GetString(63650))
            iOFacID = pOutFC.FindField(EmbeddedResources.GetString(63667))
            iOCustID = pOutFC.FindField(EmbeddedResources.GetString(63688))

            If iOFacID = -1 Then
                Call WorkspaceHelpers.AddFieldToClass(pOutFC, EmbeddedResources.GetString(63667), EmbeddedResources.GetString(46628), _
                    10, 0, "", 0)
                iOFacID = pOutFC.FindField(EmbeddedResources.GetString(63667))
            End If

            If iOCustID = -1 Then
                Call WorkspaceHelpers.AddFieldToClass(pOutFC, EmbeddedResources.GetString(63688), EmbeddedResources.GetString(46628), _
                    10, 0, "", 0)
                iOCustID = pOutFC.FindField(EmbeddedResources.GetString(63688))
            End If

            If iOFacName = -1 Then
                Call WorkspaceHelpers.AddFieldToClass(pOutFC, EmbeddedResources.GetString(63633), EmbeddedResources.GetString(7139), _
                    20, 0, "", 0)
                iOFacName = pOutFC.FindField(EmbeddedResources.GetString(63633))
            End If

            If iOCustName = -1 Then
                Call WorkspaceHelpers.AddFieldToClass(pOutFC, EmbeddedResources.GetString(63650), EmbeddedResources.GetString(7139), _
                    20, 0, "", 0)
                iOCustName = pOutFC.FindField(EmbeddedResources.GetString(63650))
            End If

            If iOCost = -1 Then
                Call WorkspaceHelpers.AddFieldToClass(pOutFC, EmbeddedResources.GetString(58415), EmbeddedResources.GetString(6794), _
                    10, 2, "", 0)
                iOCost = pOutFC.FindField(EmbeddedResources.GetString(58415))
            End If
            ' Both dictionaries are keyed by the 0-based reading order (i for facilities, l for
            ' customers), not by feature OIDs; those keys are the row and column indices of the
            ' distance matrix, and every location routine below depends on that.
            Dim dicCust As New Dictionary(Of Integer, ETNCustomer)
            Dim dicFac As New Dictionary(Of Integer, ETNFacility)

            lJob = 1
            '1 - read facilities
            sMsgHeader = EmbeddedResources.GetString(63709)
            sMsgText = EmbeddedResources.GetString(63756)
            ' The feature count sizes the progress bar, and the step size from ET_GetStep sets how
            ' often the loop updates the dialog and checks for cancel.
            Dim numFeatures As Integer = pFacilityFC.FeatureCount(Nothing)
            Dim stepSize As Integer = GeoHelpers.ET_GetStep(numFeatures)
            lPDCurPos = PolygonTools.ET_InitializeProgDialog(pProgressDialog, pStepProgressor, pTrackCancel, numFeatures, _
                stepSize, sMsgHeader, sMsgText, True)

            lJob = 2
            Dim customer As NetworkData.ETNPoint
            Dim pFeat As IFeature
            Dim pMAware As IMAware
            Dim pPoint0 As IPoint

            pMAware = Nothing
            inCursor = pFacilityFC.Search(Nothing, False)
            pFeat = inCursor.NextFeature()
            Dim facCol As New List(Of NetworkData.ETNPoint)
            Dim i As Integer = 0
            Do While (Not pFeat Is Nothing)
                ' Progress and cancel are only checked every stepSize features, so a cancel
                ' request takes effect at the next multiple of stepSize.
                If i Mod stepSize = 0 Then
                    pStepProgressor.Message = CStr(i) + EmbeddedResources.GetString(47307) + CStr(numFeatures) + EmbeddedResources.GetString(47316)
                    lPDCurPos = pTrackCancel.Continue()
                    Call pStepProgressor.Step()
                    If Not lPDCurPos Then
                        Exit Do
                    End If
                End If
                pPoint0 = pFeat.Shape
                customer = New NetworkData.ETNPoint
                customer.X = pPoint0.X
                customer.Y = pPoint0.Y
                ' OID holds the 0-based position used as matrix column and dictionary key, while
                ' Index keeps the real feature OID for the output attributes.
                customer.OID = i
                customer.Index = pFeat.OID
                ' The facility name falls back to the feature OID as text when no name field was
                ' found, when the value is Nothing, or when it is blank after trimming.
                If (iNAME <> -1) Then
                    If pFeat.Value(iNAME) Is Nothing Then
                        customer.Name = pFeat.OID.ToString()
                    Else
                        sCustName = pFeat.Value(iNAME).ToString()

                        If Len(Trim(sCustName)) = 0 Then
                            customer.Name = pFeat.OID.ToString()
                        Else
                            customer.Name = sCustName
                        End If
                    End If
                Else
                    customer.Name = pFeat.OID.ToString()
                End If
                ' The facility record uses the same coordinates and position; its Fixed flag, set
                ' below, decides whether ETN_LocationMain must keep it in every solution.
                Dim testfac As New ETNFacility(customer.X, customer.Y, customer.Z, customer.OID, 0, 0, 0)
                If (iTYPE <> -1) Then
                    If pFeat.Value(iTYPE) Is Nothing Then
                        testfac.Fixed = 0
                    Else
                        Dim sType As String
                        sType = pFeat.Value(iTYPE).ToString()
                        ' A facility is fixed when its type text equals the first resource string
                        ' exactly, or when its lower-cased text equals either of the other two;
                        ' any other value, a Nothing value or a missing type field makes it a
                        ' movable candidate.
                        If sType = EmbeddedResources.GetString(44436) Or (LCase(sType) = EmbeddedResources.GetString(63805)) Or _
                        (LCase(sType) = EmbeddedResources.GetString(63822)) Then

                            testfac.Fixed = 1
                        Else
                            testfac.Fixed = 0
                        End If
                    End If
                Else
                    testfac.Fixed = 0
                End If
                ' dicFac and facCol are filled together under the same index i, so facCol(k) and
                ' dicFac(k) always describe the same facility.
                dicFac.Add(i, testfac)
                facCol.Add(customer)
                i = i + 1
                pFeat = inCursor.NextFeature()
            Loop
            ' A cancel leaves the loop with lPDCurPos False; the partly read data are discarded
            ' and Nothing is returned.
            If Not lPDCurPos Then
                Call InputDialogs.ShowMessage(EmbeddedResources.GetString(47355), EmbeddedResources.GetString(63833), False)
                Return Nothing
            End If
            lPDCurPos = PolygonTools.ET_FinalizeProgDialog(pProgressDialog, pStepProgressor, pTrackCancel)

            '2 - read customers
            lJob = 3
            sMsgText = EmbeddedResources.GetString(63858)
            numFeatures = pCustomersFC.FeatureCount(Nothing)
            stepSize = GeoHelpers.ET_GetStep(numFeatures)
            lPDCurPos = PolygonTools.ET_InitializeProgDialog(pProgressDialog, pStepProgressor, pTrackCancel, numFeatures, _
                stepSize, sMsgHeader, sMsgText, True)

            ' The facility cursor is released before the variable is reused, because the Finally
            ' block only releases whatever inCursor holds at the end.
            GeoHelpers.ET_ReleaseCOMObject(inCursor)
            inCursor = pCustomersFC.Search(Nothing, False)
            pFeat = inCursor.NextFeature()
            Dim l As Integer = 0
            Dim m As Integer = 0
            Dim customer1 As NetworkData.ETNPoint
            Dim custCol As New List(Of NetworkData.ETNPoint)
            Do While (Not pFeat Is Nothing)

                If (m Mod stepSize = 0) Then
                    pStepProgressor.Message = CStr(m) + EmbeddedResources.GetString(47307) + CStr(numFeatures) + EmbeddedResources.GetString(47316)
                    lPDCurPos = pTrackCancel.Continue()
                    Call pStepProgressor.Step()
                    If Not lPDCurPos Then
                        Exit Do
                    End If
                End If
                pPoint0 = pFeat.Shape
                ' Each customer point is tagged with its own reference and projected into the
                ' facility reference, so its coordinates are comparable with facility coordinates
                ' in the matrix.
                pPoint0.SpatialReference = pCustSpatialRef
                pPoint0.Project(pSpatialReference)
                customer1 = New NetworkData.ETNPoint
                customer1.X = pPoint0.X
                customer1.Y = pPoint0.Y
                customer1.OID = l
                customer1.Index = pFeat.OID

                ' The name field text is used unless it is blank after trimming, in which case the
                ' OID is used; a null stored value converts to empty text through DBNull's
                ' ToString and so also falls back to the OID.
                If (iCName <> -1) Then
                    If iCName <> -1 Then
                        sCustName = pFeat.Value(iCName).ToString()
                        If Len(Trim(sCustName)) = 0 Then
                            customer1.Name = pFeat.OID.ToString()
                        Else
                            customer1.Name = sCustName
                        End If
                    Else
                        customer1.Name = pFeat.OID.ToString()
                    End If
                Else
                    customer1.Name = pFeat.OID.ToString()
                End If
                customer1.CutOff = dCutOff

                ' The customer starts with AltX/AltY at its own position, Center -1 meaning no
                ' facility, Cost and WCost at the 1,000,000,000 placeholder, and its cutoff; a
                ' later evaluation with bUpdate overwrites Center, Cost, AltX and AltY.
                Dim trialCust As New ETNCustomer(customer1.X, customer1.Y, customer1.Z, customer1.X, _
                    customer1.Y, customer1.OID, -1, 1000000000, 1000000000, customer1.CutOff)
                dicCust.Add(l, trialCust)
                custCol.Add(customer1)
                l = l + 1
                m = m + 1
                pFeat = inCursor.NextFeature()
            Loop
            If Not lPDCurPos Then
                Call InputDialogs.ShowMessage(EmbeddedResources.GetString(47355), EmbeddedResources.GetString(63833), False)
                Return Nothing
            End If
            lPDCurPos = PolygonTools.ET_FinalizeProgDialog(pProgressDialog, pStepProgressor, pTrackCancel)

            '3 = Build matrix of Euclidean distance
            lJob = 4
            Dim iKey1 As Integer = 1
            Dim iFeatFac As Integer = facCol.Count
            Dim dInf As Double = 1000000000
            Dim lineGeom As IGeometry = Nothing

            Dim iNCust As Integer = custCol.Count
            Dim iNFac As Integer = facCol.Count

            ' Without a licence the run stops here with sMessage set and no dialog as soon as
            ' either input holds more than 100 points; for example, 150 customers with 20
            ' facilities is refused.
            If Not state Then
                If iNCust > 100 Or iNFac > 100 Then
                    sMessage = EmbeddedResources.GetString(56048)
                    Return Nothing
                End If
            End If
            lJob = 41

            ' Rows are customers and columns are facilities, matching the dictionary keys; Single
            ' cells use half the memory of Double, so 10,000 customers by 500 facilities is
            ' 5,000,000 cells of 4 bytes, about 20 MB.
            Dim EuclMatrix(iNCust - 1, iNFac - 1) As Single

            lJob = 42
            sMsgText = EmbeddedResources.GetString(63913)
            numFeatures = iNFac
            ' This stage uses a step size of 1 and advances once per facility, because each
            ' facility fills a whole matrix column.
            lPDCurPos = PolygonTools.ET_InitializeProgDialog(pProgressDialog, pStepProgressor, pTrackCancel, numFeatures, _
                1, sMsgHeader, sMsgText, True)
            Dim pCustPnt As NetworkData.ETNPoint
            Dim pMeasure As NetworkData.ETNPoint
            Dim iInd3 As Integer
            Dim dMatDist As Single

            m = 0
            ' iKey1 is the facility column and iInd3 the customer row; both advance in the order
            ' the lists were filled, so cell (r, c) is the distance between custCol(r) and
            ' facCol(c).
            iKey1 = 0
            lJob = 6
            For Each pCustPnt In facCol
                pStepProgressor.Message = CStr(m) + EmbeddedResources.GetString(47307) + CStr(iNFac) + EmbeddedResources.GetString(47316)
                lPDCurPos = pTrackCancel.Continue()
                Call pStepProgressor.Step()
                If Not lPDCurPos Then
                    Exit For
                End If

                iInd3 = 0
                For Each pMeasure In custCol
                    ' This is plain Euclidean distance, computed in Double and stored as Single;
                    ' for points (0,0) and (3,4) the cell holds 5.
                    dMatDist = CSng(Math.Sqrt((pCustPnt.X - pMeasure.X) ^ 2 + (pCustPnt.Y - pMeasure.Y) ^ 2))
                    EuclMatrix(iInd3, iKey1) = dMatDist
                    iInd3 = iInd3 + 1
                Next

                iKey1 = iKey1 + 1
                m = m + 1
            Next
            If Not lPDCurPos Then
                Call InputDialogs.ShowMessage(EmbeddedResources.GetString(47355), EmbeddedResources.GetString(63833), False)
                Return Nothing
            End If
            lPDCurPos = PolygonTools.ET_FinalizeProgDialog(pProgressDialog, pStepProgressor, pTrackCancel)

            '4 - do selection of n facilities
            sMsgText = EmbeddedResources.GetString(63962)
            ' The selection stage has a fixed two-step progress bar; ETN_LocationMain runs between
            ' the single step and the finalize call and is not interrupted by the cancel button.
            numFeatures = 2
            lJob = 7
            lPDCurPos = PolygonTools.ET_InitializeProgDialog(pProgressDialog, pStepProgressor, pTrackCancel, numFeatures, _
                1, sMsgHeader, sMsgText, True)
            pStepProgressor.Step()

            ' On success every customer in dicCust holds its nearest selected facility in Center,
            ' the distance in Cost, and that facility's coordinates in AltX/AltY; False means too
            ' many fixed facilities or an error, and then no rows are written.
            Dim bCandidatesOK As Boolean = ETN_LocationMain(EuclMatrix, dicCust, dicFac, iNumberFacilities)

            ' 5 = Evaluate total cost
            lJob = 8
            lPDCurPos = PolygonTools.ET_FinalizeProgDialog(pProgressDialog, pStepProgressor, pTrackCancel)
            sMsgText = EmbeddedResources.GetString(64073)
            numFeatures = iNCust
            ' The step size comes from the customer count because the link loop below runs once
            ' per customer.
            stepSize = GeoHelpers.ET_GetStep(dicCust.Count)
            lPDCurPos = PolygonTools.ET_InitializeProgDialog(pProgressDialog, pStepProgressor, pTrackCancel, numFeatures, _
                stepSize, sMsgHeader, sMsgText, True)

            If bCandidatesOK Then
                ' A buffered insert cursor and a single reusable feature buffer are handed to
                ' InsertLinkFeature for every link row.
                pFeatCur = pOutFC.Insert(True)
                inFeatureBuffer = pOutFC.CreateFeatureBuffer()
                Dim OutCostFC As IFeatureClass
                Dim kk As Integer
                Dim iFIDFac As Integer
                Dim iff As Boolean

                ' The summary class is created with the workspace type that was detected for the
                ' link output path, and in the facility spatial reference.
                If sDriver = EmbeddedResources.GetString(45194) Then
                    OutCostFC = WorkspaceHelpers.CreateEmptyFeatureClass(sOutFacFN, EmbeddedResources.GetString(63622), EmbeddedResources.GetString(16487), pSpatialReference, _
                        EmbeddedResources.GetString(51940), False, False, Nothing)
                Else
                    OutCostFC = WorkspaceHelpers.CreateEmptyFeatureClassOther(sOutFacFN, EmbeddedResources.GetString(63622), EmbeddedResources.GetString(16487), pSpatialReference, _
                        EmbeddedResources.GetString(51940), False, False, Nothing)
                End If

                ' Output Facilities layers
                iFIDFac = OutCostFC.FindField(EmbeddedResources.GetString(63667))
                ' These indexes locate the summary attributes written below: facility id, name,
                ' type text (stored through iFalloff), customer count, largest link length and
                ' summed link length.
                iFact = OutCostFC.FindField(EmbeddedResources.GetString(63633))
                iFalloff = OutCostFC.FindField(EmbeddedResources.GetString(64184))
                iCustomers = OutCostFC.FindField(EmbeddedResources.GetString(64193))
                iMaxDist = OutCostFC.FindField(EmbeddedResources.GetString(64212))
                iTotDist = OutCostFC.FindField(EmbeddedResources.GetString(64229))
                If iFIDFac = -1 Then
                    Call WorkspaceHelpers.AddFieldToClass(OutCostFC, EmbeddedResources.GetString(63667), EmbeddedResources.GetString(46628), _
                        10, 0, "", 0)
                    iFIDFac = OutCostFC.FindField(EmbeddedResources.GetString(63667))
                End If
                If iFact = -1 Then
                    Call WorkspaceHelpers.AddFieldToClass(OutCostFC, EmbeddedResources.GetString(63633), EmbeddedResources.GetString(7139), _
                        20, 0, "", 0)
                    iFact = OutCostFC.FindField(EmbeddedResources.GetString(63633))
                End If
                If iFalloff = -1 Then
                    Call WorkspaceHelpers.AddFieldToClass(OutCostFC, EmbeddedResources.GetString(64184), EmbeddedResources.GetString(7139), _
                        10, 0, "", 0)
                    iFalloff = OutCostFC.FindField(EmbeddedResources.GetString(64184))
                End If
                If iCustomers = -1 Then
                    Call WorkspaceHelpers.AddFieldToClass(OutCostFC, EmbeddedResources.GetString(64193), EmbeddedResources.GetString(46628), _
                        10, 0, "", 0)
                    iCustomers = OutCostFC.FindField(EmbeddedResources.GetString(64193))
                End If
                If iMaxDist = -1 Then
                    Call WorkspaceHelpers.AddFieldToClass(OutCostFC, EmbeddedResources.GetString(64212), EmbeddedResources.GetString(6794), _
                        10, 2, "", 0)
                    iMaxDist = OutCostFC.FindField(EmbeddedResources.GetString(64212))
                End If
                If iTotDist = -1 Then
                    Call WorkspaceHelpers.AddFieldToClass(OutCostFC, EmbeddedResources.GetString(64229), EmbeddedResources.GetString(6794), _
                        10, 2, "", 0)
                    iTotDist = OutCostFC.FindField(EmbeddedResources.GetString(64229))
                End If

                ' Holds one summary record for each facility that actually receives a customer,
                ' keyed by the facility's matrix position (custFinal.Center).
                Dim AllocationDictionary As New Dictionary(Of Integer, NetworkData.SelectedFacility)
                lJob = 81
                kk = 0
                Dim kMoveFac As Integer
                Dim selCust As NetworkData.SelectedFacility

                ' Each customer yields a line from its assigned facility (AltX, AltY) to itself
                ' (X, Y); its length matches Cost up to Single precision, because both come from
                ' the same coordinates.
                For Each kMoveFac In dicCust.Keys
                    If kk Mod stepSize = 0 Then
                        pStepProgressor.Message = CStr(kk) + EmbeddedResources.GetString(47307) + CStr(iNCust) + EmbeddedResources.GetString(47316)
                        lPDCurPos = pTrackCancel.Continue()
                        Call pStepProgressor.Step()
                        If Not lPDCurPos Then
                            Exit For
                        End If
                    End If

                    lJob = 82
                    Dim custFinal As ETNCustomer = dicCust(kMoveFac)
                    Dim sOrigin As IPoint = New ESRI.ArcGIS.Geometry.Point
                    sOrigin.PutCoords(custFinal.AltX, custFinal.AltY)

                    Dim sDestination As IPoint = New ESRI.ArcGIS.Geometry.Point
                    sDestination.PutCoords(custFinal.X, custFinal.Y)

                    Dim pLine As IPolyline = New ESRI.ArcGIS.Geometry.Polyline
                    pLine.FromPoint = sOrigin
                    pLine.ToPoint = sDestination
                    lJob = 83
                    If Not (pLine.IsEmpty) Then
                        ' Customers whose nearest selected facility lies beyond the cutoff get no
                        ' link and are left out of the facility totals; a customer at exactly the
                        ' cutoff distance is kept.
                        If (custFinal.CutOff >= custFinal.Cost) Then
                            pMAware = pLine
                            pMAware.MAware = True
                            pLine.SpatialReference = pOutSpatialRef
                            lineGeom = pLine

                            lJob = 84

                            ' The first customer of a facility creates its record with count 1 and
                            ' both distances set to this cost; each later customer adds 1 to the
                            ' count, keeps the larger distance and adds to the total. For costs 4,
                            ' 7 and 2 the record ends with NumCust 3, MaxDist 7 and TotDist 13.
                            If AllocationDictionary.ContainsKey(custFinal.Center) Then
                                selCust = AllocationDictionary(custFinal.Center)
                                selCust.NumCust = selCust.NumCust + 1
                                If selCust.MaxDist <= custFinal.Cost Then
                                    selCust.MaxDist = custFinal.Cost
                                End If
                                selCust.TotDist = selCust.TotDist + custFinal.Cost
                                ' The modified record is stored back under the same key so that
                                ' the dictionary holds the updated values.
                                AllocationDictionary(custFinal.Center) = selCust
                            Else
                                selCust = New NetworkData.SelectedFacility
                                selCust.OID = custFinal.Center
                                selCust.NumCust = 1
                                ' custFinal.Center is used as a position in facCol and a key in
                                ' dicFac, so the facility id that ETN_EvaluateCandidates writes
                                ' must equal the reading position i; custFinal.ObjectId is used
                                ' the same way with custCol.
                                selCust.Name = facCol(custFinal.Center).Name

                                ' The type text records whether the facility was fixed by its
                                ' input type value or chosen by the search.
                                If dicFac(custFinal.Center).Fixed = 1 Then
                                    selCust.Type = EmbeddedResources.GetString(64250)
                                Else
                                    selCust.Type = EmbeddedResources.GetString(64267)
                                End If
                                selCust.X = facCol(custFinal.Center).X
                                selCust.Y = facCol(custFinal.Center).Y
                                selCust.MaxDist = custFinal.Cost
                                selCust.TotDist = custFinal.Cost
                                AllocationDictionary.Add(custFinal.Center, selCust)
                            End If

                            lJob = 85
                            ' The link row stores the real feature OIDs (Index) and the names of
                            ' both ends plus the distance, not the internal positions.
                            iff = InsertLinkFeature(pFeatCur, inFeatureBuffer, lineGeom, facCol(custFinal.Center).Index, _
                                custCol(custFinal.ObjectId).Index, iOFacID, iOCustID, _
                                facCol(custFinal.Center).Name, custCol(custFinal.ObjectId).Name, custFinal.Cost, _
                                iOFacName, iOCustName, iOCost)
                            lJob = 852
                        End If
                    End If
                    kk = kk + 1

                Next
                lJob = 86
                ' A cancel during the link loop stops before any summary point is written and
                ' returns Nothing.
                If Not lPDCurPos Then
                    Call InputDialogs.ShowMessage(EmbeddedResources.GetString(47355), EmbeddedResources.GetString(63833), False)
                    Return Nothing
                End If
                lPDCurPos = PolygonTools.ET_FinalizeProgDialog(pProgressDialog, pStepProgressor, pTrackCancel)
                inFacCursor = OutCostFC.Insert(True)
                inFacFeatureBuffer = OutCostFC.CreateFeatureBuffer()
                lJob = 87
                Dim fID As Integer
                ' One summary point is written per used facility, at its original location; a
                ' selected facility whose customers all lie beyond the cutoff has no record and so
                ' no point.
                For Each fID In AllocationDictionary.Keys
                    selCust = AllocationDictionary(fID)
                    Dim ptFac As IPoint = New ESRI.ArcGIS.Geometry.Point
                    ptFac.PutCoords(selCust.X, selCust.Y)
                    inFacFeatureBuffer.Shape = ptFac

                    ' Each attribute is written only when its index is valid; an index of -1 is
                    ' skipped instead of raising an error.
                    If iFIDFac <> -1 Then
                        inFacFeatureBuffer.Value(iFIDFac) = selCust.OID
                    End If
                    If iFact <> -1 Then
                        inFacFeatureBuffer.Value(iFact) = selCust.Name.ToString()
                    End If
                    If iFalloff <> -1 Then
                        inFacFeatureBuffer.Value(iFalloff) = selCust.Type.ToString()
                    End If
                    If iCustomers <> -1 Then
                        inFacFeatureBuffer.Value(iCustomers) = selCust.NumCust
                    End If
                    If iMaxDist <> -1 Then
                        inFacFeatureBuffer.Value(iMaxDist) = selCust.MaxDist
                    End If
                    If iTotDist <> -1 Then
                        inFacFeatureBuffer.Value(iTotDist) = selCust.TotDist
                    End If
                    inFacCursor.InsertFeature(inFacFeatureBuffer)

                Next
                lJob = 88

                lJob = 9
                ' Only the link class is returned; the summary class is reached through the name
                ' passed in sOutFacFN.
                Return pOutFC
            Else
                Return Nothing
            End If

        Catch Exc As Exception
            ' The message comes from the VB Err object, which the runtime fills when an exception
            ' is caught, and lJob is appended to the caption to show the failing stage.
            Dim myErr As ErrObject = Err()
            Call InputDialogs.ShowMessage(myErr.Description, EmbeddedResources.GetString(64284) + CStr(lJob), False)
            Return Nothing
        Finally
            ' Cursors, buffers and progress objects are released on every exit path, including the
            ' early returns, where some of these variables are still Nothing.
            GeoHelpers.ET_ReleaseCOMObject(pFeatCur)
            GeoHelpers.ET_ReleaseCOMObject(inFeatureBuffer)
            GeoHelpers.ET_ReleaseCOMObject(inFacCursor)
            GeoHelpers.ET_ReleaseCOMObject(inFacFeatureBuffer)
            GeoHelpers.ET_ReleaseCOMObject(inCursor)
            GeoHelpers.ET_ReleaseCOMObject(pTrackCancel)
            GeoHelpers.ET_ReleaseCOMObject(pProgressDialog)

        End Try

    End Function

    ''' <summary>
    ''' Runs a swap heuristic. It seeds the selected set with every fixed facility, then adds the
    ''' first movable ones in facDic order until lNumFac are chosen. It then repeatedly offers each
    ''' unselected facility in place of each movable member and keeps any swap that lowers the total
    ''' cost. Center 1 marks membership of the current set, and Candidate 1 marks a facility already
    ''' handled in the current pass. When lNumFac is at least the number of facilities, the seed
    ''' holds all of them and the first pass finds nothing to try.
    ''' </summary>
    Public Function ETN_LocationMain(ByVal ODM(,) As Single, ByRef custDic As Dictionary(Of Integer, ETNCustomer), _
    ByRef facDic As Dictionary(Of Integer, ETNFacility), ByVal lNumFac As Integer) As Boolean

        ' Purpose:  base on the distance matrix, select the number of 
        '           facilities to be used for allocation
        '
        ' Inputs:
        '   ODM     - Customer-to-facility distance matrix - basis for Location Analysis
        '   custDic - Customer structure with .Center field initialized to -1
        '   facDic  - Facility dictionary
        '   lNumFac - Number of facilities to select.
        '
        ' Additional:
        '   When analysis completes custDic.Center contains the selected
        '   facility number.

        Dim bBetterOne As Boolean = True
        Dim bTryOK As Boolean
        Dim iFacility As Integer

        Try

            ' 1: create candidate dictionary from fixed facilities
            Dim fct As ETNFacility
            Dim onFac As KeyValuePair(Of Integer, ETNFacility)
            Dim KeyFac As Integer
            Dim candDic As New Dictionary(Of Integer, ETNFacility)
            For Each onFac In facDic
                KeyFac = onFac.Key
                fct = onFac.Value
                If fct.Fixed = 1 Then
                    fct.Candidate = 1
                    fct.Center = 1
                    candDic.Add(KeyFac, fct)
                End If
            Next

            ' check for candidate dictionary larger than needed
            If candDic.Count > lNumFac Then
                ' Fixed facilities cannot be dropped, so more of them than lNumFac makes the
                ' request impossible; with 4 fixed and lNumFac 3 the run ends here and
                ' ETN_Allocation writes no rows.
                Call InputDialogs.ShowMessage(EmbeddedResources.GetString(64319), EmbeddedResources.GetString(64477), False)
                Return False
            End If

            ' add further facilities to candDic if necessary
            For Each onFac In facDic
                KeyFac = onFac.Key
                fct = onFac.Value
                If Not candDic.ContainsKey(KeyFac) Then
                    ' Movable facilities fill the remaining places in enumeration order, and the
                    ' loop exits as soon as the set reaches lNumFac.
                    If candDic.Count < lNumFac Then
                        fct.Candidate = 1
                        fct.Center = 1
                        candDic.Add(KeyFac, fct)
                    Else
                        Exit For
                    End If
                End If
            Next

            Dim dRez1 As Double

            ' 2: initialize
            Dim newFac As ETNFacility

            ' initialize counters
            Dim i As Integer = 0
            ' This evaluation with update both sets the starting total dRez1 and assigns every
            ' customer to its nearest seed facility, so a run without any improving swap still
            ' leaves a complete allocation.
            dRez1 = ETN_EvaluateCandidates(ODM, candDic, custDic, True)


            ' 3: Find best n-Facility set solution
            Do While bBetterOne = True
                ' Each pass starts as unimproved; any accepted swap sets the flag again and forces
                ' another full pass. Every accepted swap strictly lowers the total, so no set of
                ' facilities recurs and the passes come to an end.
                bBetterOne = False
                For Each onFac In facDic
                    KeyFac = onFac.Key
                    fct = onFac.Value
                    ' See if facility is already in candidates set            
                    If fct.Candidate = 0 And fct.Center = 0 Then
                        ' candDic is passed ByRef and is replaced when a cheaper set exists;
                        ' iFacility then names the dropped facility, and dRez1 is the cost to
                        ' beat.
                        bTryOK = ETN_TryFacility(ODM, KeyFac, candDic, facDic, custDic, iFacility, dRez1)
                        If bTryOK = True Then
                            bBetterOne = True
                            ' The accepted set is re-evaluated with update, so the customers and
                            ' dRez1 follow it at once, and later trials in the same pass must beat
                            ' this lower cost.
                            dRez1 = ETN_EvaluateCandidates(ODM, candDic, custDic, True)
                            newFac = facDic(iFacility)

                            ' The dropped facility leaves the set but is marked as handled, so it
                            ' is not swapped straight back in during this pass; the entering
                            ' facility is marked as a member.
                            newFac.Center = 0
                            newFac.Candidate = 1
                            fct.Center = 1
                            fct.Candidate = 1
                        Else ' don't change center list
                            fct.Center = 0
                            fct.Candidate = 1
                        End If
                    End If
                Next

                ' After each pass, every facility outside the set becomes eligible again,
                ' including those dropped during the pass.
                For Each onFac In facDic
                    KeyFac = onFac.Key
                    fct = onFac.Value
                    If fct.Center = 0 Then
                        fct.Candidate = 0
                    End If
                Next

                i = i + 1
            Loop

            Return True

        Catch Exc As Exception
            ' Any exception shows a dialog and reports failure, so ETN_Allocation writes no
            ' output.
            Dim EObj As ErrObject = Err()
            Call InputDialogs.ShowMessage(EObj.Description, EmbeddedResources.GetString(64477), False)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Puts facility iFacIndex in place of each movable member of candDic in turn and scores each
    ''' trial set with ETN_EvaluateCandidates without touching the customers. The cheapest trial is
    ''' kept in bestDic, with kBest as the member it displaced; candDic is replaced and keyOut set
    ''' only when that cost is below z0. For example, with members 3 (fixed), 7 and 9 and iFacIndex
    ''' 5, the trials are {3, 5, 9} dropping 7 and {3, 7, 5} dropping 9, while position 0 is skipped
    ''' because 3 is fixed.
    ''' </summary>
    Public Function ETN_TryFacility(ByVal ODM(,) As Single, ByVal iFacIndex As Integer, _
    ByRef candDic As Dictionary(Of Integer, ETNFacility), ByVal facDic As Dictionary(Of Integer, ETNFacility), _
    ByVal custDic As Dictionary(Of Integer, ETNCustomer), ByRef keyOut As Integer, ByVal z0 As Double) As Boolean

        ' Purpose: try to add a facility to search and determine whether this is really better
        '          exchange heuristics
        '
        ' Inputs:
        '   ODM     - Customer-to-facility distance matrix
        '   iFacIndex - Candidate facility
        '   candDic - Current dictionary with selected facilities
        '   facDic  - List of potential facilities to substitute
        '
        ' Returns:
        '   True if a better facility set was found; keyOut then holds the
        '   facility that was replaced
        '

        Dim bFlag As Boolean
        Dim kMoveFac As Integer
        Try

            ' 1 initialize as high value
            Dim z As Double = 1.0E+100
            ' If every member is fixed, kBest stays -1 and z stays 1E+100, so the final test fails
            ' and candDic is left unchanged.
            Dim kBest As Integer = -1

            ' add the candidate
            Dim newDic As New Dictionary(Of Integer, ETNFacility)
            Dim bestDic As New Dictionary(Of Integer, ETNFacility)
            Dim iCount As Integer = 0
            Dim z0k As Double

            Dim onFac As KeyValuePair(Of Integer, ETNFacility)
            Dim KeyFac As Integer
            Dim candFac As ETNFacility
            Dim aPair As KeyValuePair(Of Integer, ETNFacility)
            Dim aKey As Integer
            Dim aFac As ETNFacility
            Dim bestPair As KeyValuePair(Of Integer, ETNFacility)
            Dim bestKey As Integer
            ' iCount selects the position in candDic to replace for this trial; the inner loop
            ' rebuilds the whole set with iFacIndex at that position and the other members in
            ' their enumeration order.
            For Each onFac In candDic
                KeyFac = onFac.Key
                candFac = onFac.Value
                Dim iListCount As Integer = 0
                newDic = New Dictionary(Of Integer, ETNFacility)
                For Each aPair In candDic
                    aKey = aPair.Key
                    aFac = aPair.Value

                    If iCount = iListCount Then
                        ' A fixed member may never be removed: bFlag is cleared, the member is
                        ' left out of newDic, and this trial is not evaluated.
                        If aFac.Fixed = 1 Then
                            bFlag = False
                        Else
                            ' Adding iFacIndex would raise a duplicate-key error if it were
                            ' already a member; ETN_LocationMain only offers facilities from
                            ' outside the set.
                            newDic.Add(iFacIndex, facDic(iFacIndex))
                            kMoveFac = aKey
                            bFlag = True
                        End If
                    Else
                        newDic.Add(aKey, candDic(aKey))
                    End If
                    iListCount = iListCount + 1
                Next
                If bFlag Then
                    ' if not a facility to be dropped - compute total cost
                    ' for a new set of candidate facilities
                    z0k = ETN_EvaluateCandidates(ODM, newDic, custDic, False)

                    ' The strict comparison keeps the first of several equally cheap trials, and
                    ' bestDic receives its own copy of the winning entries.
                    If z0k < z Then   ' found a better candidate - record it
                        z = z0k
                        kBest = kMoveFac
                        bestDic = New Dictionary(Of Integer, ETNFacility)
                        For Each bestPair In newDic
                            bestKey = bestPair.Key
                            bestDic.Add(bestKey, newDic(bestKey))
                        Next
                    End If
                End If

                iCount = iCount + 1

            Next

            ' keep the best facility set found, and exit
            If z < z0 Then
                ' Only a strict improvement over the current cost z0 changes candDic, and the
                ' caller's reference is pointed at a new dictionary instead of editing the old
                ' one.
                keyOut = kBest
                candDic = New Dictionary(Of Integer, ETNFacility)
                For Each bestPair In bestDic
                    bestKey = bestPair.Key
                    candDic.Add(bestKey, bestDic(bestKey))
                Next
                ETN_TryFacility = True

            Else
                ETN_TryFacility = False

            End If

        Catch Exc As Exception
            ' Errors end the trial quietly with False, which ETN_LocationMain treats as no
            ' improvement.
            ETN_TryFacility = False
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' ODM rows are indexed by customer keys and columns by candidate facility keys, so both
    ''' dictionaries must use matrix positions as keys. For each customer the smallest value over
    ''' the candidate columns is taken, with the first candidate winning a tie, and these minima are
    ''' summed. For two customers with distances {4, 9} and {6, 2} to candidates A and B, the total
    ''' is 4 + 2 = 6, with the first customer assigned to A and the second to B. With an empty
    ''' candidate set, each customer adds 1E+100 and keeps its old assignment.
    ''' </summary>
    Public Function ETN_EvaluateCandidates(ByVal ODM(,) As Single, ByVal candDic As Dictionary(Of Integer, ETNFacility), _
    ByVal custDic As Dictionary(Of Integer, ETNCustomer), ByVal bUpdate As Boolean) As Double

        ' Purpose:  compute location costs by summing all of the distances from each candidate
        '           facility to each customer.  Store the best matching candidate facility in each custom
        '           if requested by bUpdate Boolean flag
        '           
        ' Inputs:
        '   ODM    - Customer-to-facility distance matrix
        '   CandDic - candidate Facility dictionary
        '   CustDic - existing customer and best allocation dictionary
        '   
        ' Returns: total incidence cost of the FacDic set of facilities.
        '   i.e., it computes Z for the FacDic proposed set of locations.
        '
        ' Note:    ODM is on all custimers to all facilities 
        '
        ' Updates:
        '   custDic - can update (if bUpdate) with best match facility to customer assignements
        '
        Try
            ' This code written to be the central location computation functionality for several
            '   algorithms
            ' 
            Dim dMinVal As Double
            Dim dCurrVal As Double
            Dim dCost As Double = 0.0

            ' loop on customers

            Dim onKPair As KeyValuePair(Of Integer, ETNCustomer)
            Dim KCust As Integer
            Dim celm As ETNCustomer
            For Each onKPair In custDic
                KCust = onKPair.Key
                celm = onKPair.Value
                ' For each customer, keep track of the best (ie closest) facility
                '   based on ODM - copy customer info into cTest
                Dim ctest As New ETNCustomer(celm.X, celm.Y, celm.Z, celm.AltX, celm.AltY, _
                    celm.ObjectId, celm.Center, celm.Cost, celm.WCost, celm.CutOff)

                ' for each pair of customers and candidate facilites
                dMinVal = 1.0E+100

                Dim NextFacility As ETNFacility
                Dim NextKey As KeyValuePair(Of Integer, ETNFacility)
                Dim FacKey As Integer
                For Each NextKey In candDic
                    FacKey = NextKey.Key
                    NextFacility = NextKey.Value

                    ' find closest facility to given customer
                    dCurrVal = ODM(KCust, FacKey)
                    If dCurrVal < dMinVal Then
                        dMinVal = dCurrVal
                        ' Center receives the facility's ObjectId, which ETN_Allocation later uses
                        ' as a list position, and AltX/AltY receive its coordinates as the start
                        ' point of the link line.
                        ctest.Center = NextFacility.ObjectId
                        ctest.Cost = dCurrVal
                        ctest.AltX = NextFacility.X
                        ctest.AltY = NextFacility.Y
                    End If
                Next

                ' keep running total of incidence costs
                dCost = dCost + dMinVal

                ' With bUpdate the nearest-facility result is copied onto the stored customer
                ' celm, where the caller reads Center, Cost, AltX and AltY from dicCust
                ' afterwards.
                If bUpdate Then
                    celm.Center = ctest.Center
                    celm.Cost = ctest.Cost
                    celm.AltX = ctest.AltX
                    celm.AltY = ctest.AltY
                End If

            Next
            ' The total is in the same distance units as ODM and is compared directly with earlier
            ' totals by the callers.
            ETN_EvaluateCandidates = dCost

        Catch Exc As Exception
            ' On an exception a dialog is shown and the function returns 0, the default Double,
            ' because its result was never assigned.
            Dim EObj As ErrObject = Err()
            Call InputDialogs.ShowMessage(EObj.Description, EmbeddedResources.GetString(64541), False)
        End Try
    End Function
End Module

End Namespace
