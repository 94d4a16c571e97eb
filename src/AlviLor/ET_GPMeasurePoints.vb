' Defines a geoprocessing tool that takes a point feature layer, a Z- or M-aware polyline feature
' layer, a spacing value and an optional spatial reference, and produces an output feature class.
' ParameterInfo builds five parameters in a fixed order (points, lines, output, spacing, spatial
' reference). Validate and Execute both read values by those positions, so the three must change
' together. Validate checks the inputs and derives the output schema from the point input's fields
' plus extra fields. Execute unpacks the values, handles overwriting and hands the work to
' ETGW_CoreClass.MeasurePoints. The gpValue field is scratch space that both methods overwrite for
' each parameter they read.
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.Carto

Imports GeoWizardsInterop
Imports GeoTools

Imports System.Linq

Namespace AlviLor
''' <summary>
''' Implements IGPFunction, so the geoprocessing framework drives it: it reads ParameterInfo, calls
''' Validate as values change, then calls Execute with the same value array.
''' </summary>
Public Class ET_GPMeasurePoints
    Implements IGPFunction

    ''' <summary>
    ''' Scratch holder for the parameter value currently being examined; Validate and Execute
    ''' reassign it for every parameter, so nothing useful survives from one call to the next.
    ''' </summary>
    Private gpValue As IGPValue
    ''' <summary>
    ''' Cached parameter definitions, filled lazily on the first Validate call; element i describes
    ''' the same parameter as element i of the paramvalues arrays passed in.
    ''' </summary>
    Private gpvParameters As IArray
    Private gpUtilities As GPUtilities
    ''' <summary>
    ''' Replaced with a fresh ETGW_CoreClass in both IsLicensed and Execute; Execute runs
    ''' MeasurePoints on it.
    ''' </summary>
    Private meODWGCreatorCore As ETGW_CoreClass

    Public Sub New()
        ' This one GPUtilities instance does all the unpacking, decoding, existence checks and
        ' deletes in Validate and Execute.
        gpUtilities = New GPUtilities
    End Sub

#Region "IGPFunction Members"
    Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return EmbeddedResources.GetString(17284) '"Measure Points"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return NameFactory.CreateFunctionName(36)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Dim lresult As Integer
            lresult = 2250
            Return lresult
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            Dim lresult As String
            ' The resource string is appended directly to the application directory with no
            ' separator added, so it must supply any leading path separator itself.
            lresult = My.Application.Info.DirectoryPath & EmbeddedResources.GetString(59519)

            Return lresult
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return EmbeddedResources.GetString(110826)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return EmbeddedResources.GetString(3335) ' "ET_GPMeasurePoints"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returning Nothing lets the framework build its standard dialog from ParameterInfo.
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        ' Nothing means no custom renderer is supplied for any parameter.
        Return Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        ' A new core object is created on every call, and the tool counts as licensed only when
        ' ET_Torbi returns exactly 101 for this argument.
        meODWGCreatorCore = New ETGW_CoreClass
        If meODWGCreatorCore.ET_Torbi(552988) = 101 Then
            Return True
        Else
            Return False
        End If
    End Function

    Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' If building any parameter throws, the whole property returns Nothing rather than a
            ' partial array.
            Try
                Dim araParameters As IArray = Nothing
                araParameters = New ESRI.ArcGIS.esriSystem.Array() 'Empty array to contain IGPParameter objects.'

                Dim featureDomain As IGPFeatureClassDomain
                Dim lgpParameter As IGPParameterEdit

                'InPoints FS
                lgpParameter = New GPParameter
                ' Parameter index 0, the input points. The domain admits only point feature
                ' classes, and Validate and Execute read this value by position 0.
                featureDomain = New GPFeatureClassDomain
                featureDomain.AddType(esriGeometryType.esriGeometryPoint)
                lgpParameter.DataType = New GPFeatureLayerType
                lgpParameter.Domain = featureDomain
                lgpParameter.Value = New GPFeatureLayer
                lgpParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                lgpParameter.DisplayName = EmbeddedResources.GetString(83567)
                lgpParameter.Name = EmbeddedResources.GetString(83594)
                lgpParameter.Enabled = True
                lgpParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                araParameters.Add(lgpParameter)

                'InLines FS
                lgpParameter = New GPParameter
                ' Parameter index 1, the input lines. The domain admits only polylines, and
                ' Validate further requires them to be Z- or M-aware and in the same coordinate
                ' system as the points.
                featureDomain = New GPFeatureClassDomain
                featureDomain.AddType(esriGeometryType.esriGeometryPolyline)
                lgpParameter.DataType = New GPFeatureLayerType
                lgpParameter.Domain = featureDomain
                lgpParameter.Value = New GPFeatureLayer
                lgpParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                lgpParameter.DisplayName = EmbeddedResources.GetString(101182)
                lgpParameter.Name = EmbeddedResources.GetString(101217)
                lgpParameter.Enabled = True
                lgpParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                araParameters.Add(lgpParameter)

                'OutPoints FC
                lgpParameter = New GPParameter
                ' Parameter index 2, the output feature class. Validate later replaces this value
                ' with a copy that carries the derived shape type and fields.
                lgpParameter.DataType = New DEFeatureClassType
                lgpParameter.Value = New DEFeatureClass
                lgpParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                lgpParameter.DisplayName = EmbeddedResources.GetString(83621) '"Output Points"
                lgpParameter.Enabled = True
                lgpParameter.Name = EmbeddedResources.GetString(83662)
                lgpParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                araParameters.Add(lgpParameter)

                'Calculate
                lgpParameter = New GPParameter
                ' Parameter index 3, the spacing value. Execute parses it with CDbl and passes it
                ' to MeasurePoints as measureEvery.
                lgpParameter.DataType = New GPDoubleType
                lgpParameter.Value = New GPDouble
                lgpParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                lgpParameter.DisplayName = EmbeddedResources.GetString(110871) '"Measure Points Every"
                lgpParameter.Enabled = True
                lgpParameter.Name = EmbeddedResources.GetString(84971)
                lgpParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                araParameters.Add(lgpParameter)

                'Spatial Reference
                lgpParameter = New GPParameter
                ' Parameter index 4, the only optional one. When left empty, Execute passes
                ' Nothing as the spatial reference to MeasurePoints.
                lgpParameter.DataType = New GPSpatialReferenceType
                lgpParameter.Value = New GPSpatialReference
                lgpParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                lgpParameter.DisplayName = EmbeddedResources.GetString(94944) '"Spatial Reference"
                lgpParameter.Enabled = True
                lgpParameter.Name = EmbeddedResources.GetString(95005)
                lgpParameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                araParameters.Add(lgpParameter)


                ' Positions 0 to 4 in this array are the indexes Validate and Execute use, so
                ' adding or reordering parameters means updating both methods.
                Return araParameters
            Catch
                Return Nothing
            End Try
        End Get
    End Property


    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim inPointsFC As IFeatureClass = Nothing
        Dim lastMessage As IGPMessage
        Dim gpMessages As IGPMessages
        Dim gpParameter As IGPParameter
        Dim gpEnumParameter As IGPParameter

        Dim featureclass_inPolygon As IFeatureClass = Nothing
        gpMessages = New GPMessages

        Try
            GeoHelpers.FillValue()

            ' The definitions are built once and reused; later Validate calls do not rebuild them.
            If (gpvParameters Is Nothing) Then
                gpvParameters = IGPFunction_ParameterInfo
            End If

            ' InternalValidate yields one message per parameter, so the loop below can replace the
            ' message at the same index as the parameter it checks.
            gpMessages = gpUtilities.InternalValidate(gpvParameters, paramvalues, updateValues, True, envMgr)

            ' Parameters are visited in ascending order, so inPointsFC, decoded at index 0, is
            ' already set when the lines (1) and the spatial reference (4) are compared against
            ' it. If the points are empty or missing, it stays Nothing and those comparisons are
            ' skipped.
            For counter As Integer = 0 To gpvParameters.Count - 1
                gpParameter = gpvParameters.Element(counter)
                gpEnumParameter = paramvalues.Element(counter)
                gpValue = gpUtilities.UnpackGPValue(gpEnumParameter)

                lastMessage = gpMessages.GetMessage(counter)

                ' Empty values skip every check, so a blank optional spatial reference never
                ' produces a warning.
                If Not gpValue.IsEmpty Then
                    'Input Points
                    If counter = 0 Then
                        If gpUtilities.Exists(gpValue) = True Then
                            'Get the Tablename
                            Dim tableName As String = gpValue.GetAsText
                            If tableName.Contains(EmbeddedResources.GetString(44921)) Then tableName = PathHelper.GetGdbPath(tableName)

                            ' DecodeFeatureLayer fills inPointsFC through its argument, which is
                            ' why the variable is declared before the loop rather than per
                            ' iteration.
                            gpUtilities.DecodeFeatureLayer(gpValue, inPointsFC, Nothing)
                        End If

                    ElseIf counter = 1 Then
                        If gpUtilities.Exists(gpValue) = True Then
                            'Get the Tablename
                            Dim tableName As String = gpValue.GetAsText
                            If tableName.Contains(EmbeddedResources.GetString(44921)) Then tableName = PathHelper.GetGdbPath(tableName)

                            gpUtilities.DecodeFeatureLayer(gpValue, featureclass_inPolygon, Nothing)

                            'Check the geometry type of the input featureclass
                            If Not (GeoHelpers.IsZAware(featureclass_inPolygon) Or GeoHelpers.IsMAware(featureclass_inPolygon)) Then
                                ' Lines with neither Z nor M values are rejected with an error on
                                ' parameter 1. The early Return means the output schema and
                                ' spatial reference are not processed in this pass.
                                gpMessages.ReplaceError(counter, 2, gpParameter.DisplayName & EmbeddedResources.GetString(88708))
                                Return gpMessages
                            End If

                            'Check whether the coordinate systems are the same 
                            If Not inPointsFC Is Nothing Then
                                ' The points' and lines' spatial references must match. A mismatch
                                ' is an error and also ends validation early.
                                Dim pTargetDS As IGeoDataset = inPointsFC
                                Dim pTargetSpatialReference As ISpatialReference = pTargetDS.SpatialReference

                                pTargetDS = featureclass_inPolygon
                                Dim pInputSpatialReference As ISpatialReference = pTargetDS.SpatialReference

                                If GeoHelpers.IsSameSpatialReference(pTargetSpatialReference, pInputSpatialReference) = False Then
                                    gpMessages.ReplaceError(counter, 2, EmbeddedResources.GetString(82770)) '"The inputfeatureclasses have different coordinate systems!")
                                    Return gpMessages
                                End If
                            End If
                        End If

                    ElseIf counter = 2 Then
                        'Output Featureclass
                        Dim tableName As String = gpValue.GetAsText
                        ' The converted path is what GetWorkspaceType inspects to decide how the
                        ' output fields are standardised.
                        If tableName.Contains(EmbeddedResources.GetString(44921)) Then tableName = PathHelper.GetGdbPath(tableName)
                        Dim workspaceName As String = WorkspaceHelpers.GetWorkspaceType(tableName)

                        ' An empty workspace type leaves the output value as entered, with no
                        ' derived schema and no error.
                        If Not workspaceName = String.Empty Then
                            ' The output schema is based on parameter 0, the input points, not on
                            ' the lines.
                            Dim ps As IGPParameter = paramvalues.Element(0)
                            Dim gpv As IGPValue = gpUtilities.UnpackGPValue(ps)
                            Dim deTable As IDETable = gpUtilities.DecodeDETable(gpv)

                            ' If the points cannot be decoded as a data element table, validation
                            ' stops here and returns the messages gathered so far.
                            If deTable Is Nothing Then Return gpMessages

                            'Determine the ShapeType of the Input Feature Class
                            Dim inputFeatureClass As IDEFeatureClass = deTable

                            ' The input's Fields are cloned so that adding output fields never
                            ' alters the input table's own field collection.
                            Dim fieldsEdit As IFieldsEdit = deTable.Fields
                            Dim cloneable As IClone = fieldsEdit
                            Dim outFields As IFieldsEdit = cloneable.Clone
                            Dim outFieldsObject As IFields = Nothing

                            ' Three workspace types are recognised. The first gets standard
                            ' fields, the other two get workstation fields, and any other type is
                            ' reported as an error on the output parameter.
                            If workspaceName = EmbeddedResources.GetString(45194) Then
                                outFieldsObject = WorkspaceHelpers.GetStandardFields(CType(outFields, IFields), Nothing)
                            ElseIf workspaceName = EmbeddedResources.GetString(45304) Or workspaceName = EmbeddedResources.GetString(45396) Then
                                outFieldsObject = WorkspaceHelpers.GetWorkstationFields(CType(outFields, IFields))
                            Else
                                gpMessages.ReplaceError(counter, 2, gpParameter.DisplayName & EmbeddedResources.GetString(84198)) '" - Can only be written to coverage or geodatabase!"
                                Return gpMessages
                            End If

                            ' If the helper returns Nothing, the unmodified clone is kept as the
                            ' output schema.
                            If Not outFieldsObject Is Nothing Then
                                outFields = outFieldsObject
                            End If

                            ' Every extra field is added only when FindField returns -1, so
                            ' repeated validation passes do not create duplicates. This one is an
                            ' integer field.
                            Dim fieldIndex As Long = outFields.FindField(EmbeddedResources.GetString(46617)) '"RouteID"
                            If fieldIndex = -1 Then
                                'If the Attribute RouteID does not exist, add the ID-Field to the output points 
                                Dim fieldName As IFieldEdit = New ESRI.ArcGIS.Geodatabase.Field
                                fieldName.Name_2 = EmbeddedResources.GetString(46617) '"RouteID"
                                fieldName.Type_2 = esriFieldType.esriFieldTypeInteger
                                outFields.AddField(fieldName)
                            End If

                            ' HasM and HasZ are read from the input points. For example, points
                            ' with Z but no M give the output a Z_VALUE field but no M_VALUE
                            ' field.
                            If inputFeatureClass.HasM = True Then
                                fieldIndex = outFields.FindField(EmbeddedResources.GetString(91578)) 'M_VALUE
                                If fieldIndex = -1 Then
                                    'Add M-Field
                                    Dim fieldName As IFieldEdit = New ESRI.ArcGIS.Geodatabase.Field
                                    fieldName.Name_2 = EmbeddedResources.GetString(91578) 'M_VALUE
                                    fieldName.Type_2 = esriFieldType.esriFieldTypeDouble
                                    outFields.AddField(fieldName)
                                End If
                            End If

                            If inputFeatureClass.HasZ = True Then
                                fieldIndex = outFields.FindField(EmbeddedResources.GetString(91569)) 'Z_VALUE
                                If fieldIndex = -1 Then
                                    'Add Z-Field
                                    Dim fieldName As IFieldEdit = New ESRI.ArcGIS.Geodatabase.Field
                                    fieldName.Name_2 = EmbeddedResources.GetString(91569) 'Z_VALUE
                                    fieldName.Type_2 = esriFieldType.esriFieldTypeDouble
                                    outFields.AddField(fieldName)
                                End If
                            End If

                            ' The three double fields below are ensured on every output, whatever
                            ' the input's Z or M state.
                            fieldIndex = outFields.FindField(EmbeddedResources.GetString(110904)) 'L_Total
                            If fieldIndex = -1 Then
                                Dim fieldName As IFieldEdit = New ESRI.ArcGIS.Geodatabase.Field
                                fieldName.Name_2 = EmbeddedResources.GetString(110904) 'L_Total
                                fieldName.Type_2 = esriFieldType.esriFieldTypeDouble
                                outFields.AddField(fieldName)
                            End If

                            fieldIndex = outFields.FindField(EmbeddedResources.GetString(109303)) 'L_Current
                            If fieldIndex = -1 Then
                                Dim fieldName As IFieldEdit = New ESRI.ArcGIS.Geodatabase.Field
                                fieldName.Name_2 = EmbeddedResources.GetString(109303) 'L_Current
                                fieldName.Type_2 = esriFieldType.esriFieldTypeDouble
                                outFields.AddField(fieldName)
                            End If

                            fieldIndex = outFields.FindField(EmbeddedResources.GetString(58415)) 'Angle to Origin
                            If fieldIndex = -1 Then
                                Dim fieldName As IFieldEdit = New ESRI.ArcGIS.Geodatabase.Field
                                fieldName.Name_2 = EmbeddedResources.GetString(58415) 'Angle to Origin
                                fieldName.Type_2 = esriFieldType.esriFieldTypeDouble
                                outFields.AddField(fieldName)
                            End If

                            ' A clone of the entered output value receives the input's shape type
                            ' and the new fields. PackGPValue then writes it back into paramvalues
                            ' element 2, which is how the derived schema reaches the framework.
                            cloneable = gpValue
                            Dim gpFeatureClassName As IGPValue = cloneable.Clone
                            Dim gpFeatureClass As IDEFeatureClass = gpFeatureClassName
                            gpFeatureClass.ShapeType = inputFeatureClass.ShapeType
                            deTable = gpFeatureClass
                            deTable.Fields = outFields
                            gpFeatureClassName = deTable

                            gpUtilities.PackGPValue(gpFeatureClassName, gpEnumParameter)

                        End If
                    ElseIf counter = 4 Then
                        ' When the value arrives as a variable, it is unpacked first so that the
                        ' cast to IGPSpatialReference below sees the actual spatial reference.
                        If TypeOf gpValue Is IGPVariable Then
                            gpValue = gpUtilities.UnpackGPValue(gpValue)
                        End If

                        'Spatial Reference
                        Dim gpSpatialReference As IGPSpatialReference = gpValue
                        Dim poSpatialReference As ISpatialReference = gpSpatialReference.SpatialReference

                        If Not inPointsFC Is Nothing Then
                            Dim pTargetDS As IGeoDataset = inPointsFC
                            Dim pTargetSpatialReference As ISpatialReference = pTargetDS.SpatialReference

                            ' A spatial reference that differs from the points only gives a
                            ' warning here, unlike the points/lines mismatch, which is an error.
                            ' Execute later discards such a reference.
                            If GeoHelpers.IsSameSpatialReference(pTargetSpatialReference, poSpatialReference) = False Then
                                gpMessages.ReplaceWarning(counter, EmbeddedResources.GetString(110917))
                            End If
                        End If
                    End If

                End If
            Next counter
        Catch ex As Exception
            ' Any exception ends the loop and adds one error with the error text, so parameters
            ' after the failing one are not checked in this pass.
            gpMessages.AddError(2, EmbeddedResources.GetString(83009) & Err.Description & EmbeddedResources.GetString(83016)) '"Cannot validate. ("" - "")")
        End Try
        Return gpMessages
    End Function

    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute
        Dim measureEvery As Double
        Dim inFeatureclass As IFeatureClass = Nothing
        Dim inPolygon As IFeatureClass = Nothing
        Dim parameter As IGPParameter
        Dim outStr As String
        Dim gpSpatialReference As IGPSpatialReference
        Dim pSpatialReference As ISpatialReference = Nothing

        Try
            ' A fresh core object is created for each run, and MeasurePoints is called on it
            ' below.
            meODWGCreatorCore = New ETGW_CoreClass

            ' From here on, a local gpvParameters holds the runtime values; the field keeps the
            ' cached definitions.
            Dim gpvParameters As IArray = paramvalues


            'InPoints FS
            parameter = gpvParameters.Element(0)
            ' Each parameter is read the same way: if the value is an IGPVariable it is unpacked
            ' to the underlying value, then decoded or read as text.
            gpValue = parameter.Value
            If TypeOf gpValue Is IGPVariable Then
                gpValue = gpUtilities.UnpackGPValue(gpValue)
            End If
            gpUtilities.DecodeFeatureLayer(gpValue, inFeatureclass, Nothing)

            'InLines FS
            parameter = gpvParameters.Element(1)
            gpValue = parameter.Value
            If TypeOf gpValue Is IGPVariable Then
                gpValue = gpUtilities.UnpackGPValue(gpValue)
            End If
            ' The polyline input is decoded into inPolygon, which MeasurePoints receives as its
            ' second argument.
            gpUtilities.DecodeFeatureLayer(gpValue, inPolygon, Nothing)

            'OutPoints FC
            parameter = gpvParameters.Element(2)
            gpValue = parameter.Value
            If TypeOf gpValue Is IGPVariable Then
                gpValue = gpUtilities.UnpackGPValue(gpValue)
            End If
            ' The output path text is used both in messages and as the target location passed to
            ' MeasurePoints.
            outStr = gpValue.GetAsText

            'Checks if the overwrite output option is set and the outputfile is already existing
            Dim overwriteOutputOption As IGeoProcessorSettings = envMgr
            ' An existing output is deleted only when the environment allows overwriting.
            ' Otherwise the run ends with an error before anything is computed.
            If gpUtilities.Exists(gpValue) = True Then
                If overwriteOutputOption.OverwriteOutput = True Then
                    message.AddWarning(outStr & EmbeddedResources.GetString(83035)) '" - Already existing output will be overwritten!")
                    gpUtilities.Delete(gpValue)
                Else
                    message.AddError(2, outStr & EmbeddedResources.GetString(83098)) '" - Output already exists")
                    Exit Sub
                End If
            End If

            'Measure Points Every
            parameter = gpvParameters.Element(3)
            gpValue = parameter.Value
            If TypeOf gpValue Is IGPVariable Then
                gpValue = gpUtilities.UnpackGPValue(gpValue)
            End If
            ' CDbl parses the text with the current culture. Text that cannot be parsed throws and
            ' ends up in the catch below as an execution error.
            measureEvery = CDbl(gpValue.GetAsText)

            'Spatial Reference
            parameter = gpvParameters.Element(4)
            gpValue = parameter.Value
            If TypeOf gpValue Is IGPVariable Then
                gpValue = gpUtilities.UnpackGPValue(gpValue)
            End If


            ' If no spatial reference was given, pSpatialReference stays Nothing.
            If Not gpValue.IsEmpty Then
                gpSpatialReference = gpValue
                pSpatialReference = gpSpatialReference.SpatialReference

                'Check whether the input featureclass have the selected coordinate system 
                Dim pTargetDS As IGeoDataset = inFeatureclass
                Dim pTargetSpatialReference As ISpatialReference = pTargetDS.SpatialReference

                ' On a mismatch with the input points, the chosen reference is reset to Nothing,
                ' so MeasurePoints gets no explicit spatial reference.
                If GeoHelpers.IsSameSpatialReference(pTargetSpatialReference, pSpatialReference) = False Then
                    message.AddWarning(EmbeddedResources.GetString(96167)) '"The selected coordinate system does not fit to the coordinate system from the input featureclass. Using the coordinate system from the input.")
                    pSpatialReference = Nothing
                End If
            End If


            'Check ETGW-Licence
            If Not (2 * RegistryNative.SecondIndexes(5) + RegistryNative.SecondIndexes(2) + RegistryNative.SecondIndexes(9) = 10) Then
                ' When the sum of the SecondIndexes values is not 10, a licence message is shown
                ' and the run ends without adding a geoprocessing error.
                Dim bool As Boolean = GeoHelpers.ShowLicenseMessage(EmbeddedResources.GetString(214))
                Exit Sub
            End If
            '-------------------------------------------------------------------------------------------------------

            Dim errMsg As String = String.Empty

            ' Progress is initialised only after all parameter and licence checks have passed.
            AppState.InitProgress()

            'Measure Points Function
            Dim m_pOutFC As IFeatureClass = meODWGCreatorCore.MeasurePoints(inFeatureclass, inPolygon, outStr, measureEvery, pSpatialReference, errMsg)


            ' A Nothing result counts as failure, and errMsg, which starts empty, is appended to
            ' the error. Any other result is treated as success with no further message.
            If m_pOutFC Is Nothing Then
                message.AddError(2, EmbeddedResources.GetString(111181) & errMsg)
                Exit Sub
            End If


        Catch ex As Exception
            ' Any exception during the run, including unpacking, parsing or MeasurePoints itself,
            ' is reported as one error carrying the error description.
            message.AddError(2, EmbeddedResources.GetString(111272) & Err.Description)
        End Try
    End Sub

#End Region

End Class
End Namespace
