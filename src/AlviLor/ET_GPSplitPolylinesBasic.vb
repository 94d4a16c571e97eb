' Defines a geoprocessing tool that takes a polyline layer, an output feature class, a
' point-location keyword and a search radius, and hands them to ETGW_CoreClass.SplitPolylineBasic.
' ParameterInfo builds the four parameter definitions. Validate caches them and edits the
' framework's messages. It also gives the output parameter a schema: the input's fields plus an
' integer MY_OID field. Execute reads the runtime values in the same index order, handles
' overwriting and the radius, runs a licence check, then calls the core split. Validate and
' Execute both reuse the m_value field as scratch.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports GeoTools
Imports GeoWizardsInterop

Namespace AlviLor
Public Class ET_GPSplitPolylinesBasic
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction
    ''' <summary>
    ''' Holds only the most recently unpacked parameter value; Validate and Execute overwrite it at
    ''' every step, so it carries no meaning between calls.
    ''' </summary>
    Private m_value As IGPValue
    ''' <summary>
    ''' Filled on the first Validate call from ParameterInfo and reused afterwards; its positions
    ''' must match the runtime array that Validate indexes in parallel.
    ''' </summary>
    Private m_paramvalues As IArray
    Private m_gpUtilities As GPUtilities = New GPUtilities
    ''' <summary>
    ''' Recreated in both IsLicensed and Execute; Execute also uses it to perform the split.
    ''' </summary>
    Private m_Logfile As ETGW_CoreClass

    Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get

            Return ((ChrW(80) + ChrW(111)) + ChrW(108) + ChrW(121) + ChrW(108) + ChrW(105) + ChrW(110) + ChrW(101) + ChrW(110) + ChrW(32) + ChrW(97) +
                   ChrW(117) + ChrW(102) + ChrW(116) + ChrW(114) + ChrW(101) + ChrW(110) + ChrW(110) + ChrW(101) + ChrW(110))
        End Get
    End Property
    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            ' The name object comes from NameFactory; DirectCast throws at run time if the
            ' returned object is not an IName.
            Dim pUIDClass = NameFactory.CreateFunctionName(94)
            Return DirectCast(pUIDClass, IName)

        End Get
    End Property
    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 6280
        End Get
    End Property
    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' Resolved against the application's own directory, so the help file must sit in a
            ' help subfolder there.
            Return My.Application.Info.DirectoryPath & "\help\ETGW.chm"
        End Get
    End Property
    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return "DecomposeMultipart.xml"
        End Get
    End Property
    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return "ET_GPSplitPolylinesBasic"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returning Nothing supplies no custom dialog class, leaving the framework to use its
            ' own.
            Return Nothing
        End Get
    End Property


    Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        m_Logfile = New ETGW_CoreClass
        ' Only a return value of 101 counts as licensed; any other value makes the tool report
        ' itself unlicensed.
        If m_Logfile.ET_Torbi(552988) = 101 Then
            Return True
        Else
            Return False
        End If
    End Function

    Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' Parameter order is fixed: 0 input layer, 1 output feature class, 2 point location, 3
            ' search radius. Validate and Execute read values by these indexes, so reordering here
            ' breaks both.
            Try

                Dim parameterArray As ESRI.ArcGIS.esriSystem.IArray = New ESRI.ArcGIS.esriSystem.Array
                Dim pInPolyParam As IGPParameterEdit = New GPParameter()
                Dim pInPolyParamDomain As IGPFeatureClassDomain = New GPFeatureClassDomain
                ' The domain admits only polyline layers as input.
                pInPolyParamDomain.AddType(esriGeometryType.esriGeometryPolyline)
                pInPolyParam.DataType = New GPFeatureLayerType
                pInPolyParam.Domain = pInPolyParamDomain
                pInPolyParam.Value = New GPFeatureLayer
                pInPolyParam.Direction = (esriGPParameterDirection.esriGPParameterDirectionInput)
                pInPolyParam.DisplayName = "Input Features"
                pInPolyParam.Name = "Input_Features"
                pInPolyParam.Enabled = True
                pInPolyParam.ParameterType = (esriGPParameterType.esriGPParameterTypeRequired)
                parameterArray.Add(pInPolyParam)

                ' The same variable is reassigned for each parameter; every earlier object was
                ' already added to the array before the reassignment.
                pInPolyParam = New GPParameter()
                pInPolyParam.DataType = New DEFeatureClassType
                pInPolyParam.Value = New DEFeatureClass
                pInPolyParam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pInPolyParam.DisplayName = "Output Feature Class"
                pInPolyParam.Name = "Output_Feature_Class"
                pInPolyParam.Enabled = True
                pInPolyParam.ParameterType = (esriGPParameterType.esriGPParameterTypeRequired)
                parameterArray.Add(pInPolyParam)

                pInPolyParam = New GPParameter()
                pInPolyParam.DataType = New GPStringType
                pInPolyParam.Value = New GPString
                pInPolyParam.Direction = (esriGPParameterDirection.esriGPParameterDirectionInput)
                pInPolyParam.DisplayName = "Point Location"
                pInPolyParam.Enabled = True
                pInPolyParam.Name = "Snap_Type_(optional)"
                pInPolyParam.ParameterType = (esriGPParameterType.esriGPParameterTypeRequired)

                ' The coded domain limits the point location to five keywords. NO_SNAP is the only
                ' keyword for which Validate and Execute accept an empty radius.
                Dim pInPoslType As IGPCodedValueDomain = New GPCodedValueDomain
                pInPoslType.AddStringCode("NO_SNAP", "NO_SNAP")
                pInPoslType.AddStringCode("SNAP", "SNAP")
                pInPoslType.AddStringCode("END", "END")
                pInPoslType.AddStringCode("VERTEX", "VERTEX")
                pInPoslType.AddStringCode("INTERSECTION", "INTERSECTION")
                pInPolyParam.Domain = pInPoslType

                parameterArray.Add(pInPolyParam)

                pInPolyParam = New GPParameter()
                pInPolyParam.DataType = New GPDoubleType
                pInPolyParam.Value = New GPDouble
                pInPolyParam.Direction = (esriGPParameterDirection.esriGPParameterDirectionInput)
                pInPolyParam.DisplayName = "Search Radius or Tolerance"
                pInPolyParam.Enabled = True
                pInPolyParam.Name = "Search_Radius"
                ' Although marked optional, the radius is required by Validate and Execute
                ' whenever the point location is anything other than NO_SNAP.
                pInPolyParam.ParameterType = (esriGPParameterType.esriGPParameterTypeOptional)


                parameterArray.Add(pInPolyParam)


                Return parameterArray

            Catch
                Return Nothing
            End Try
        End Get
    End Property

    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim pInFc As IFeatureClass = Nothing
        Dim pMessages As IGPMessages = New GPMessages
        Try
            GeoHelpers.FillValue()

            If m_paramvalues Is Nothing Then m_paramvalues = IGPFunction_ParameterInfo

            ' The returned messages are then adjusted per parameter, looked up and replaced by the
            ' same index i used for the value arrays.
            pMessages = m_gpUtilities.InternalValidate(m_paramvalues, paramvalues, updateValues, True, envMgr)

            For i = 0 To m_paramvalues.Count - 1
                Dim param = CType(m_paramvalues.Element(i), IGPParameter)
                Dim gpValue1 As IGPParameter = CType(paramvalues.Element(i), IGPParameter)
                m_value = m_gpUtilities.UnpackGPValue(gpValue1)
                Dim pMessage As IGPMessage = pMessages.GetMessage(i)

                ' Non-empty values get per-index checks; among empty values, only the radius
                ' (index 3) is checked.
                If Not m_value.IsEmpty Then
                    If i = 0 Then
                        If m_gpUtilities.Exists(m_value) Then
                            Dim sPath As String = m_value.GetAsText()
                            If sPath.Contains(("<Dataset>")) Then sPath = PathHelper.GetGdbPath(sPath)

                        End If

                    ElseIf i = 1 Then
                        Dim strName As String = m_value.GetAsText()
                        If (strName.Contains(("<Dataset>"))) Then
                            strName = PathHelper.GetGdbPath(strName)
                        End If

                        ' The workspace type string of the output path decides how the output
                        ' schema is built; "<Dataset>" paths are first converted through
                        ' PathHelper.GetGdbPath.
                        Dim catalogPath As String = WorkspaceHelpers.GetWorkspaceType(strName)

                        Select Case catalogPath
                            ' An empty workspace type leaves the output parameter untouched, so no
                            ' schema is derived.
                            Case String.Empty

                            Case Else
                                Dim pGPValue As IGPParameter = CType(paramvalues.Element(0), IGPParameter)
                                Dim pActualValue As IGPValue = m_gpUtilities.UnpackGPValue(pGPValue)
                                Dim deTable As IDETable = m_gpUtilities.DecodeDETable(pActualValue)

                                ' If the input cannot be decoded as a table, validation ends here
                                ' with the messages gathered so far, and the point location and
                                ' radius are not checked in this pass.
                                If deTable Is Nothing Then Return pMessages
                                Dim deFeatureClass = DirectCast(deTable, IDEFeatureClass)

                                Dim fieldsEdit As IFieldsEdit = CType(deTable.Fields, IFieldsEdit)
                                Dim pClone As IClone = CType(fieldsEdit, IClone)
                                ' Fields are cloned so that adding MY_OID below does not alter the
                                ' input's own field collection.
                                Dim outFieldsEdit As IFieldsEdit = CType(pClone.Clone, IFieldsEdit)
                                Dim outFields As IFields = Nothing


                                If catalogPath = "<Dataset>\ArcInfo_Standard" Then
                                    outFields = WorkspaceHelpers.GetStandardFields(outFieldsEdit, Nothing)

                                ElseIf catalogPath = "<Dataset>\ArcInfo_Workstation" Then
                                    outFields = WorkspaceHelpers.GetWorkstationFields(outFieldsEdit)
                                Else
                                    ' Any workspace type other than the two accepted ones is
                                    ' reported as an error on the output parameter, and validation
                                    ' stops.
                                    pMessages.ReplaceError(i, 2, (param.DisplayName + (" must be set to either ArcInfo_Standard or ArcInfo_Workstation")))
                                    Return pMessages
                                End If

                                ' When the helper returns Nothing, the cloned input fields are
                                ' used unchanged.
                                If outFields IsNot Nothing Then
                                    outFieldsEdit = CType(outFields, IFieldsEdit)
                                End If

                                Dim index As Long = outFieldsEdit.FindField("MY_OID")
                                ' FindField gives -1 when the field is absent, so repeated
                                ' validation passes add MY_OID only once.
                                If index = -1 Then
                                    Dim newFieldEdit As IFieldEdit = New Field
                                    newFieldEdit.Name = "MY_OID"
                                    newFieldEdit.Type = esriFieldType.esriFieldTypeInteger
                                    outFieldsEdit.AddField(newFieldEdit)
                                End If

                                Dim clone2 As IClone = CType(m_value, IClone)

                                ' The output element is cloned from the user's value so its path
                                ' is kept. Then the input's shape type is copied in and the fields
                                ' are replaced.
                                Dim outFC As IDEFeatureClass = CType(clone2.Clone, IDEFeatureClass)
                                outFC.ShapeType = deFeatureClass.ShapeType

                                deTable = CType(outFC, IDETable)
                                deTable.Fields = outFieldsEdit
                                Dim gpValue As IGPValue = CType(deTable, IGPValue)
                                ' Packing the derived element back into the runtime parameter is
                                ' what exposes the new schema to the framework.
                                m_gpUtilities.PackGPValue(gpValue, gpValue1)

                        End Select


                    ElseIf i = 2 Then

                    ElseIf i = 3 Then
                        ' The text is converted implicitly to Double. For example, -5 gets an
                        ' error and 0 passes. Text that cannot convert raises an exception, which
                        ' the outer Catch reports as a general error.
                        Dim dx As Double = m_value.GetAsText

                        If dx < 0 Then
                            pMessages.ReplaceError(i, 2, (param.DisplayName + (" must be >= 0 or  empty ")))

                        End If

                    End If
                Else

                    If i = 3 Then
                        ' An empty radius is an error unless the point location is empty or
                        ' NO_SNAP. For example, SNAP with no radius fails, while NO_SNAP with no
                        ' radius passes.
                        Dim snapTypeValue As IGPValue = m_gpUtilities.UnpackGPValue(CType(paramvalues.Element(2), IGPParameter))
                        Dim search_Method As String = snapTypeValue.GetAsText()
                        If search_Method <> String.Empty And (search_Method <> "NO_SNAP") Then
                            pMessages.ReplaceError(i, 2, (param.DisplayName + (" must be set ")))

                        End If
                    End If
                End If
            Next


            Return pMessages
        Catch
            ' Err.Description carries the text of the exception that stopped validation.
            pMessages.AddError(2, (("There is en error with this tool, Error: ") + (Err.Description + (" "))))
            Return pMessages
        End Try
    End Function

    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim pInFc As IFeatureClass = Nothing

        Dim dx As Double

        Try

            m_Logfile = New ETGW_CoreClass
            ' A local m_paramvalues holds the runtime values; the field keeps the cached definitions.
            Dim m_paramvalues As IArray = paramvalues

            Dim param = CType(m_paramvalues.Element(0), IGPParameter)
            m_value = param.Value
            ' Values held as variables are unpacked to the underlying value before use; the same
            ' pattern repeats for each parameter below.
            If TypeOf m_value Is IGPVariable Then m_value = m_gpUtilities.UnpackGPValue(m_value)

            ' DecodeFeatureLayer fills pInFc through its by-reference argument.
            m_gpUtilities.DecodeFeatureLayer(m_value, pInFc, Nothing)

            param = CType(m_paramvalues.Element(1), IGPParameter)
            m_value = param.Value
            If TypeOf m_value Is IGPVariable Then m_value = m_gpUtilities.UnpackGPValue(m_value)
            Dim outPath As String = m_value.GetAsText()
            Dim pGPGeoProcessor As IGeoProcessorSettings = CType(envMgr, IGeoProcessorSettings)
            ' An existing output is deleted, after a warning, only when overwrite is enabled.
            ' Otherwise the run stops. The deletion happens before the radius and licence checks,
            ' so a later early exit still leaves the old output removed.
            If m_gpUtilities.Exists(m_value) = True Then
                If pGPGeoProcessor.OverwriteOutput = True Then
                    message.AddWarning(outPath + " Already exists")
                    m_gpUtilities.Delete(m_value)
                Else
                    message.AddError(2, outPath + "already exists and overwrite Output is Not Enabled ")
                    Exit Sub
                End If
            End If
            param = CType(m_paramvalues.Element(2), IGPParameter)
            m_value = param.Value
            If TypeOf m_value Is IGPVariable Then m_value = m_gpUtilities.UnpackGPValue(m_value)
            Dim Snap_Type As String = m_value.GetAsText()


            param = CType(m_paramvalues.Element(3), IGPParameter)

            m_value = param.Value
            If TypeOf m_value Is IGPVariable Then m_value = m_gpUtilities.UnpackGPValue(m_value)
            ' Radius rules: an empty value becomes 0 only for NO_SNAP. Numeric text is parsed, so
            ' "2.5" gives 2.5. Non-numeric text is an error unless the keyword is NO_SNAP, in
            ' which case it becomes 0. The sign is not re-checked here; that check exists only in
            ' Validate.
            If m_value.IsEmpty Then
                If Snap_Type <> "NO_SNAP" Then
                    message.AddError(2, "Must enter a Point Location = |0|  ")
                    Exit Sub
                End If
                dx = 0
            Else

                If IsNumeric(m_value.GetAsText()) Then
                    dx = CType(m_value.GetAsText(), Double)
                ElseIf Snap_Type <> "NO_SNAP" Then
                    message.AddError(2, "Must enter a Point Location = |0|  ")
                    Exit Sub
                Else
                    dx = 0 ' we can use 0 for search radius=0 for NONE
                End If
            End If

            ' Three entries of RegistryNative.SecondIndexes are combined, and the run continues
            ' only when the weighted sum equals 10. Otherwise a licence message is shown and
            ' nothing is written.
            If (2 * RegistryNative.SecondIndexes(5) + RegistryNative.SecondIndexes(2) + RegistryNative.SecondIndexes(9) = 10) = False Then
                Dim m_ProductLicensed As Boolean = GeoHelpers.ShowLicenseMessage(EmbeddedResources.GetString(214))
                Exit Sub
            End If


            Dim LogLine As String = String.Empty

            ' Progress is initialised immediately before the long-running split.
            AppState.InitProgress()
            ' LogLine is handed to the core with the input class, output path, keyword and radius.
            ' A Nothing result is treated as failure, and LogLine is appended to the error text.
            Dim pOutFc As IFeatureClass = m_Logfile.SplitPolylineBasic(pInFc,
                                                             outPath, Snap_Type,
                                                              dx, LogLine)
            If pOutFc Is Nothing Then
                message.AddError(2, (("Execution of function not possible ") + LogLine))
                Exit Sub
            End If


        Catch
            ' Any exception, whether from reading parameters or from the split, becomes a single
            ' error message; this method does no cleanup of output already written.
            message.AddError(2, (("There is en error with this tool, Error: ") + Err.Description))
        End Try
    End Sub


End Class
End Namespace
