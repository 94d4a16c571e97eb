' Passes point features and the user's field choices to the GeoWizards core's PointToPolygonZM
' call, which returns the output feature class, and exposes that call as an ArcGIS geoprocessing
' tool. The framework reads the identity and help properties, builds the parameter list from
' ParameterInfo, calls Validate as values change and calls Execute to run the tool. Validate and
' Execute both reach parameters by position, so every index they test must follow the order in
' which ParameterInfo adds them. Validate also predicts the output schema, with polygon shape, Z
' or M flags and a height field, so the output can be described before anything runs.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geometry
Imports GeoTools

Namespace AlviLor
''' <summary>
''' Implements IGPFunction, so the framework creates it and calls its members. State kept in its
''' fields is shared across those calls.
''' </summary>
Public Class ET_GPPointToPolygonZM
    Implements IGPFunction

    ''' <summary>
    ''' Scratch holder for the value most recently read. Validate and Execute overwrite it on nearly
    ''' every step, so it carries nothing meaningful from one call to the next.
    ''' </summary>
    Private gpValue As IGPValue
    ''' <summary>
    ''' Holds the parameter definitions once Validate has run.
    ''' </summary>
    Private paramDefinitions As IArray
    ''' <summary>
    ''' One GPUtilities instance does all unpacking, decoding, existence checks and deletion for
    ''' both validation and execution.
    ''' </summary>
    Private gpUtilities As GPUtilities = New GPUtilities
    ''' <summary>
    ''' Core object that both answers the licence check and does the conversion. IsLicensed and
    ''' Execute each create a new one, so Execute does not depend on IsLicensed having run first.
    ''' </summary>
    Private ctu As GeoWizardsInterop.ETGW_CoreClass


    Private ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            ' Like every user-facing string and parameter name in this class, the text comes from
            ' EmbeddedResources by numeric key.
            Return EmbeddedResources.GetString(15526) 'Point To Polygon (Z/M)
        End Get
    End Property

    Private ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            ' The framework uses this name object to identify the tool; NameFactory builds it from
            ' a numeric id.
            Return CType(NameFactory.CreateFunctionName(29), ESRI.ArcGIS.esriSystem.IName)
        End Get
    End Property

    Private ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            ' Topic id that the framework looks up in the file returned by HelpFile.
            Return 2300
        End Get
    End Property

    Private ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The path is the application directory joined by plain concatenation with the
            ' resource text; no separator is inserted here.
            Return (My.Application.Info.DirectoryPath + EmbeddedResources.GetString(59519)) 'VelriVan.chm
        End Get
    End Property

    Private ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return EmbeddedResources.GetString(90666) 'VelriVanTooltips.xml
        End Get
    End Property

    Private ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            ' Internal tool name, as opposed to DisplayName, which is the text shown to users.
            Return EmbeddedResources.GetString(3054) 'PointToPolygonZM
        End Get
    End Property

    Private ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returning Nothing leaves the framework's standard parameter dialog in use.
            DialogCLSID = Nothing
        End Get
    End Property

    Private Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        ' No custom renderer is supplied for any parameter.
        GetRenderer = Nothing

    End Function

    Private Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' Each licence check replaces whatever core object ctu held before.
        ctu = New GeoWizardsInterop.ETGW_CoreClass
        ' The tool reports itself licensed only when the core's ET_Torbi call returns exactly 101;
        ' any other value makes this return False.
        If ctu.ET_Torbi(552988) = 101 Then
            IsLicensed = True
        Else
            IsLicensed = False
        End If

    End Function

    Private ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' A single field-picker control id is shared by every field parameter below.
            Dim fieldControlUid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            Try
                ' Any exception while building the list makes the property return Nothing.
                ' Validate then fails when it uses the list and reports the failure through its
                ' own Catch.
                fieldControlUid.Value = EmbeddedResources.GetString(81937) 'esriGeoprocessing.GPFeatureLayer
                Dim parameters As IArray = New ESRI.ArcGIS.esriSystem.ArrayClass
                Dim param As IGPParameterEdit = New GPParameterClass

                ' Index 0 is the required input layer, limited to point geometry. Every field
                ' parameter below depends on it.
                Dim featureClassDomain As IGPFeatureClassDomain = New GPFeatureClassDomainClass
                featureClassDomain.AddType(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint)
                param.DataType = New GPFeatureLayerType
                param.Domain = featureClassDomain
                param.Value = New GPFeatureLayer
                param.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = EmbeddedResources.GetString(83567) 'Input Point Features
                param.Name = EmbeddedResources.GetString(83594) 'in_point_features
                param.Enabled = True
                param.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                parameters.Add(param)

                ' Index 1 is the required output feature class. Validate fills in its schema once
                ' the user names it.
                param = New GPParameterClass
                param.DataType = New DEFeatureClassType
                param.Value = New DEFeatureClass
                param.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionOutput
                param.DisplayName = EmbeddedResources.GetString(83621) 'Output Polygon Features
                param.Enabled = True
                param.Name = EmbeddedResources.GetString(83662) 'out_polygon_features
                param.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                parameters.Add(param)

                ' Index 2 is the required height field and accepts numeric or text fields. Its
                ' choices come from the input layer.
                param = New GPParameterClass
                param.DataType = New FieldType
                Dim fieldDomain As IGPFieldDomain = New GPFieldDomainClass
                fieldDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                fieldDomain.AddType(esriFieldType.esriFieldTypeInteger)
                fieldDomain.AddType(esriFieldType.esriFieldTypeSingle)
                fieldDomain.AddType(esriFieldType.esriFieldTypeDouble)
                fieldDomain.AddType(esriFieldType.esriFieldTypeString)
                param.Domain = fieldDomain
                param.Value = New Field
                param.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = EmbeddedResources.GetString(89749) 'Height Field
                param.Enabled = True
                ' The dependency text uses the same resource key as the input parameter's Name,
                ' which ties this field list to that layer.
                param.AddDependency(EmbeddedResources.GetString(83594)) 'in_point_features
                param.Name = EmbeddedResources.GetString(89782) 'Height_Field
                param.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                param.ControlCLSID = fieldControlUid
                parameters.Add(param)

                ' Index 3 offers the codes Z, M and ZM, each code equal to its label. Validate and
                ' Execute compare the chosen text against the same resource keys.
                param = New GPParameterClass
                param.DataType = New ESRI.ArcGIS.Geoprocessing.GPStringType
                param.Value = New ESRI.ArcGIS.Geoprocessing.GPString
                param.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = EmbeddedResources.GetString(90469) 'Height Unit
                param.Enabled = True
                param.Name = EmbeddedResources.GetString(90498) 'Height_Unit
                param.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                Dim unitDomain As IGPCodedValueDomain = New ESRI.ArcGIS.Geoprocessing.GPCodedValueDomain
                unitDomain.AddStringCode(EmbeddedResources.GetString(49317), EmbeddedResources.GetString(49317)) 'Z
                unitDomain.AddStringCode(EmbeddedResources.GetString(90527), EmbeddedResources.GetString(90527)) 'M
                unitDomain.AddStringCode(EmbeddedResources.GetString(90717), EmbeddedResources.GetString(90717)) 'ZM
                param.Domain = unitDomain
                parameters.Add(param)

                ' Index 4 is an optional numeric field. Validate makes it mandatory for units Z
                ' and ZM, and Execute takes Z heights from it.
                param = New GPParameterClass
                param.DataType = New FieldType

                fieldDomain = New GPFieldDomainClass
                fieldDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                fieldDomain.AddType(esriFieldType.esriFieldTypeInteger)
                fieldDomain.AddType(esriFieldType.esriFieldTypeSingle)
                fieldDomain.AddType(esriFieldType.esriFieldTypeDouble)
                param.Domain = fieldDomain
                param.Value = New Field
                param.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = EmbeddedResources.GetString(90722) 'Min Height
                param.Enabled = True
                param.AddDependency(EmbeddedResources.GetString(83594)) 'in_point_features
                param.Name = EmbeddedResources.GetString(90749) 'Min_Height
                param.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional
                param.ControlCLSID = fieldControlUid
                parameters.Add(param)

                ' Index 5 is an optional numeric field. Validate makes it mandatory for units M
                ' and ZM, and Execute takes M values from it.
                param = New GPParameterClass
                param.DataType = New FieldType

                fieldDomain = New ESRI.ArcGIS.Geoprocessing.GPFieldDomain
                fieldDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                fieldDomain.AddType(esriFieldType.esriFieldTypeInteger)
                fieldDomain.AddType(esriFieldType.esriFieldTypeSingle)
                fieldDomain.AddType(esriFieldType.esriFieldTypeDouble)
                param.Domain = fieldDomain
                param.Value = New Field
                param.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = EmbeddedResources.GetString(90776) 'Max Height
                param.Enabled = True
                param.AddDependency(EmbeddedResources.GetString(83594)) 'in_point_features
                param.Name = EmbeddedResources.GetString(90803) 'Max_Height
                param.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional
                param.ControlCLSID = fieldControlUid
                parameters.Add(param)

                ' Index 6 is an optional flag. When it is true, Validate requires the field at
                ' index 7.
                param = New GPParameterClass

                param.DataType = New GPBooleanType
                param.Value = New GPBoolean
                param.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = EmbeddedResources.GetString(89813) 'Translate to Origin
                param.Enabled = True
                param.Name = EmbeddedResources.GetString(89844) 'TranslatetoOrigin
                param.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional

                parameters.Add(param)

                ' Index 7 is an optional numeric translation field, checked only when the flag at
                ' index 6 is set.
                param = New GPParameterClass
                param.DataType = New FieldType
                fieldDomain = New ESRI.ArcGIS.Geoprocessing.GPFieldDomain
                fieldDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                fieldDomain.AddType(esriFieldType.esriFieldTypeInteger)
                fieldDomain.AddType(esriFieldType.esriFieldTypeSingle)
                fieldDomain.AddType(esriFieldType.esriFieldTypeDouble)
                param.Domain = fieldDomain
                param.Value = New Field
                param.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = EmbeddedResources.GetString(89863) 'Translation Value
                param.Enabled = True
                param.AddDependency(EmbeddedResources.GetString(83594)) 'in_point_features
                param.Name = EmbeddedResources.GetString(89886) 'TranslationValue
                param.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional
                param.ControlCLSID = fieldControlUid
                parameters.Add(param)

                ' Index 8 is an optional case field that accepts numeric or text types. Validate
                ' applies no extra rule to it, and Execute passes its text to the core.
                param = New GPParameterClass
                param.DataType = New FieldType

                fieldDomain = New ESRI.ArcGIS.Geoprocessing.GPFieldDomain
                fieldDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                fieldDomain.AddType(esriFieldType.esriFieldTypeInteger)
                fieldDomain.AddType(esriFieldType.esriFieldTypeSingle)
                fieldDomain.AddType(esriFieldType.esriFieldTypeDouble)
                fieldDomain.AddType(esriFieldType.esriFieldTypeString)
                param.Domain = fieldDomain
                param.Value = New Field
                param.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = EmbeddedResources.GetString(89909) 'Case Field
                param.Enabled = True
                param.AddDependency(EmbeddedResources.GetString(83594)) 'in_point_features
                param.Name = EmbeddedResources.GetString(89930) 'Case_Field
                param.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional
                param.ControlCLSID = fieldControlUid
                parameters.Add(param)

                ' The order of the Add calls fixes indices 0 to 8, which Validate and Execute rely
                ' on. Inserting or moving one parameter shifts every later index.
                ParameterInfo = parameters
            Catch
                ParameterInfo = Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Runs the framework's standard checks first, then walks the parameters by index. A set output
    ''' parameter gets a schema derived from the input, and an empty optional field becomes an error
    ''' when the chosen unit or the translate flag needs it. Entry i of the returned messages
    ''' belongs to parameter i, which is why ReplaceError is called with the loop index.
    ''' </summary>
    Private Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, _
                ByVal updateValues As Boolean, _
                ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) _
                As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate

        Dim i As Integer
        Dim errMsg As IGPMessage
        Dim msgs As IGPMessages = New ESRI.ArcGIS.Geodatabase.GPMessages
        Dim p1 As IGPParameter
        Dim pv As IGPParameter
        Try
            GeoHelpers.FillValue()
            ' The definitions are built once and cached, because ParameterInfo creates new objects
            ' on every call.
            If paramDefinitions Is Nothing Then
                paramDefinitions = ParameterInfo
            End If

            'First, perform the system level validations
            msgs = gpUtilities.InternalValidate(paramDefinitions, paramvalues, updateValues, True, envMgr)

            ' Finally, let's do our own additional validations

            For i = 0 To paramDefinitions.Count - 1
                ' paramDefinitions and paramvalues share indices, so p1 describes the same
                ' parameter whose value is in pv.
                p1 = paramDefinitions.Element(i)
                pv = paramvalues.Element(i)
                ' Model variables are unpacked to their underlying value before emptiness is
                ' tested.
                gpValue = gpUtilities.UnpackGPValue(pv)
                errMsg = msgs.GetMessage(i)

                If Not gpValue.IsEmpty() Then 'User must have set a value
                    If i = 0 Then
                        If gpUtilities.Exists(gpValue) Then
                            Dim datasetPath As String = gpValue.GetAsText()
                            If datasetPath.Contains(EmbeddedResources.GetString(44921)) Then datasetPath = PathHelper.GetGdbPath(datasetPath) 'FileGDB
                        End If
                    ElseIf i = 1 Then
                        Dim datasetPath As String = gpValue.GetAsText()
                        If datasetPath.Contains(EmbeddedResources.GetString(44921)) Then datasetPath = PathHelper.GetGdbPath(datasetPath) 'FileGDB
                        ' An empty workspace type skips all schema work, and the output value
                        ' stays as the user entered it.
                        Dim workspaceType As String = WorkspaceHelpers.GetWorkspaceType(datasetPath)
                        If Not workspaceType = String.Empty Then
                            Dim pv0 As IGPParameter = paramvalues.Element(0)
                            Dim inputValue As IGPValue = gpUtilities.UnpackGPValue(pv0)
                            ' The schema starts from the input's table. If the input cannot be
                            ' decoded as one, Exit For also skips the checks for every later
                            ' parameter, including the required-field errors.
                            Dim deTable As IDETable = gpUtilities.DecodeDETable(inputValue)
                            If deTable Is Nothing Then Exit For
                            Dim inputFields As IFieldsEdit = CType(deTable.Fields, IFieldsEdit)
                            ' The input fields are cloned, so the adjustments and additions below
                            ' change only the output's field set.
                            Dim fieldsClone As IClone = inputFields
                            Dim outputFields As IFieldsEdit = CType(fieldsClone.Clone, IFieldsEdit)
                            Dim checkedFields As IFields = Nothing
                            ' One of two helpers adapts the field set to the target workspace. Any
                            ' other workspace type puts an error on the output parameter and ends
                            ' the loop.
                            Select Case workspaceType
                                Case EmbeddedResources.GetString(45194)
                                    checkedFields = WorkspaceHelpers.GetStandardFields(CType(outputFields, IFields), Nothing)
                                Case EmbeddedResources.GetString(45304)
                                    checkedFields = WorkspaceHelpers.GetWorkstationFields(CType(outputFields, IFields))
                                Case Else
                                    msgs.ReplaceError(i, 2, p1.DisplayName & EmbeddedResources.GetString(84198)) 'uses unkown method argument.
                                    Exit For
                            End Select
                            ' If the helper returns Nothing, the unadjusted clone is used.
                            If Not checkedFields Is Nothing Then outputFields = CType(checkedFields, IFieldsEdit)
                            ' A height field of type Integer is added only when no field of that
                            ' name exists after adjustment; an existing one keeps its own type.
                            Dim heightFieldIndex As Long = outputFields.FindField(EmbeddedResources.GetString(46617))
                            If heightFieldIndex = -1 Then
                                Dim newHeightField As IFieldEdit = New FieldClass
                                newHeightField.Name = EmbeddedResources.GetString(46617) 'HEIGHT
                                newHeightField.Type = esriFieldType.esriFieldTypeInteger
                                outputFields.AddField(newHeightField)
                            End If
                            ' The output geometry flags follow the unit at index 3. For example,
                            ' ZM sets both HasZ and HasM, while text matching no code leaves the
                            ' flags as the cloned value had them. The shape is polygon in every
                            ' case.
                            Dim pv3 As IGPParameter = paramvalues.Element(3)
                            Dim unitValue As IGPValue = gpUtilities.UnpackGPValue(pv3)
                            Dim unitText As String = unitValue.GetAsText
                            ' The work is done on a clone of the output value, which PackGPValue
                            ' then writes back into pv, so the derived schema becomes the
                            ' parameter's value.
                            Dim outputClone As IClone = gpValue
                            Dim outputValue As IGPValue = outputClone.Clone
                            Dim outputClass As IDEFeatureClass = CType(outputValue, IDEFeatureClass)
                            outputClass.ShapeType = esriGeometryType.esriGeometryPolygon
                            Select Case unitText
                                Case EmbeddedResources.GetString(49317) 'Z
                                    outputClass.HasZ = True
                                Case EmbeddedResources.GetString(90527) 'M
                                    outputClass.HasM = True
                                Case EmbeddedResources.GetString(90717) 'ZM
                                    outputClass.HasZ = True
                                    outputClass.HasM = True
                            End Select
                            ' The adjusted fields are attached through the IDETable view of the
                            ' same object before packing.
                            deTable = CType(outputClass, IDETable)
                            deTable.Fields = outputFields
                            outputValue = CType(deTable, IGPValue)
                            gpUtilities.PackGPValue(outputValue, pv)
                        End If
                    ElseIf i = 2 Then
                    ElseIf i = 3 Then
                    ElseIf i = 4 Then
                    ElseIf i = 5 Then
                    ElseIf i = 6 Then
                    ElseIf i = 7 Then
                    End If

                Else 'User has not set a value

                    ' An empty Min Height becomes an error on that parameter only when the unit is
                    ' Z or ZM, the same cases in which Execute looks the field up.
                    If i = 4 Then
                        Dim pv3 As IGPParameter = paramvalues.Element(3)
                        Dim unitValue As IGPValue = gpUtilities.UnpackGPValue(pv3)
                        Dim unitText As String = unitValue.GetAsText
                        If unitText = EmbeddedResources.GetString(49317) Or unitText = EmbeddedResources.GetString(90717) Then 'Z, ZM
                            msgs.ReplaceError(i, 2, p1.DisplayName & EmbeddedResources.GetString(90830))
                        End If
                    ElseIf i = 5 Then
                        ' An empty Max Height becomes an error only when the unit is M or ZM,
                        ' matching the cases in which Execute needs it.
                        Dim pv3 As IGPParameter = paramvalues.Element(3)
                        Dim unitValue As IGPValue = gpUtilities.UnpackGPValue(pv3)
                        Dim unitText As String = unitValue.GetAsText
                        If unitText = EmbeddedResources.GetString(90527) Or unitText = EmbeddedResources.GetString(90717) Then 'M, ZM
                            msgs.ReplaceError(i, 2, p1.DisplayName & EmbeddedResources.GetString(90830))
                        End If
                    ElseIf i = 7 Then
                        ' The boolean at index 6 is cast directly. An empty Translation Value is
                        ' an error only when that flag is true.
                        Dim pv6 As IGPParameter = paramvalues.Element(6)
                        Dim translateValue As IGPValue = gpUtilities.UnpackGPValue(pv6)
                        Dim translateFlag As IGPBoolean = CType(translateValue, IGPBoolean)
                        Dim translate As Boolean = translateFlag.Value
                        If translate = True Then
                            msgs.ReplaceError(i, 2, p1.DisplayName & EmbeddedResources.GetString(90830))
                        End If
                    End If

                End If
            Next i
            Validate = msgs
        Catch
            ' Any exception, such as a failed cast or an unreadable element, appends one general
            ' error that includes Err.Description to whatever messages were already gathered.
            msgs.AddError(2, EmbeddedResources.GetString(83009) & Err.Description & EmbeddedResources.GetString(83016))
            Validate = msgs
        End Try

    End Function

    ''' <summary>
    ''' Reads the nine parameters by index, handles an existing output according to the overwrite
    ''' setting and builds the height field list for the chosen unit. It then checks the licence
    ''' state and hands everything to the core's PointToPolygonZM. Each failure adds to message and
    ''' returns early; a licence failure only shows a licence message.
    ''' </summary>
    Private Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, _
                ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, _
                ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, _
                ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim inFeatureClass As IFeatureClass = Nothing

        Dim gwsettings As IGeoProcessorSettings
        Dim translateOption As IGPBoolean
        Dim translate As Boolean
        Dim p1 As IGPParameter
        Dim outputName As String
        ' This stays empty when the unit matches none of Z, M or ZM, and is passed to the core
        ' that way.
        Dim heightFields As String = String.Empty
        Dim minHeightField As String
        Dim translationField As String
        Dim heightField As String = String.Empty
        Dim maxHeightField As String = String.Empty

        Try
            ctu = New GeoWizardsInterop.ETGW_CoreClass
            'Get the input feature class
            p1 = paramvalues.Element(0)
            gpValue = p1.Value
            ' Each parameter may arrive as a model variable, so it is unpacked before use; the
            ' same pattern repeats for every index below.
            If TypeOf gpValue Is IGPVariable Then gpValue = gpUtilities.UnpackGPValue(gpValue)
            Dim queryFilter As IQueryFilter = Nothing
            ' DecodeFeatureLayer fills both the feature class and the layer's query filter, and
            ' the filter is passed unchanged to the core.
            gpUtilities.DecodeFeatureLayer(gpValue, inFeatureClass, queryFilter)

            p1 = paramvalues.Element(1)
            gpValue = p1.Value
            If TypeOf gpValue Is IGPVariable Then gpValue = gpUtilities.UnpackGPValue(gpValue)
            outputName = gpValue.GetAsText
            gwsettings = envMgr
            ' An existing output is deleted, with a warning, only when the environment allows
            ' overwriting. Otherwise the run ends with an error before the remaining parameters
            ' are read.
            If gpUtilities.Exists(gpValue) Then
                If gwsettings.OverwriteOutput = True Then
                    message.AddWarning(outputName & EmbeddedResources.GetString(83035)) 'already exists. It will be overwritten.
                    gpUtilities.Delete(gpValue)
                Else
                    message.AddError(2, outputName & EmbeddedResources.GetString(83098)) 'already exists
                    Return
                End If
            End If

            p1 = paramvalues.Element(2)
            gpValue = p1.Value
            If TypeOf gpValue Is IGPVariable Then gpValue = gpUtilities.UnpackGPValue(gpValue)
            ' This height field text goes to the core as its own argument, separate from
            ' heightFields.
            heightField = gpValue.GetAsText

            p1 = paramvalues.Element(3)
            gpValue = p1.Value
            If TypeOf gpValue Is IGPVariable Then gpValue = gpUtilities.UnpackGPValue(gpValue)
            Dim heightUnit As String = gpValue.GetAsText

            p1 = paramvalues.Element(4)
            gpValue = p1.Value
            If TypeOf gpValue Is IGPVariable Then gpValue = gpUtilities.UnpackGPValue(gpValue)
            minHeightField = gpValue.GetAsText

            p1 = paramvalues.Element(5)
            gpValue = p1.Value
            If TypeOf gpValue Is IGPVariable Then gpValue = gpUtilities.UnpackGPValue(gpValue)
            maxHeightField = gpValue.GetAsText

            ' heightFields names the field(s) the core reads heights from. For ZM both fields must
            ' exist and are joined with the separator resource, e.g. min field, separator, max field.
            If heightUnit = EmbeddedResources.GetString(90717) Then 'ZM
                ' FindField returns -1 for a name that is not in the input, so ZM stops with an
                ' error unless both the min and the max field are found.
                Dim minFieldIndex As Integer = inFeatureClass.FindField(minHeightField)
                Dim maxFieldIndex As Integer = inFeatureClass.FindField(maxHeightField)
                If minFieldIndex = -1 Or maxFieldIndex = -1 Then
                    message.AddError(2, EmbeddedResources.GetString(90867))
                    Return
                End If
                heightFields = minHeightField & EmbeddedResources.GetString(45876) & maxHeightField
            ElseIf heightUnit = EmbeddedResources.GetString(49317) Then 'Z
                ' For example, unit Z with Min Height set to ELEV makes heightFields equal ELEV; a
                ' name not found in the input ends the run instead.
                Dim minFieldIndex As Integer = inFeatureClass.FindField(minHeightField)
                If minFieldIndex = -1 Then
                    message.AddError(2, EmbeddedResources.GetString(90867))
                    Return
                End If
                heightFields = minHeightField
            ElseIf heightUnit = EmbeddedResources.GetString(90527) Then 'M
                ' Unit M uses the Max Height field alone.
                Dim maxFieldIndex As Integer = inFeatureClass.FindField(maxHeightField)
                If maxFieldIndex = -1 Then
                    message.AddError(2, EmbeddedResources.GetString(90867))
                    Return
                End If
                heightFields = maxHeightField
            End If

            p1 = paramvalues.Element(6)
            gpValue = p1.Value
            If TypeOf gpValue Is IGPVariable Then gpValue = gpUtilities.UnpackGPValue(gpValue)
            ' This cast expects index 6 to hold a boolean value; anything else throws and is
            ' reported by the Catch.
            translateOption = CType(gpValue, IGPBoolean)
            translate = translateOption.Value

            p1 = paramvalues.Element(7)
            gpValue = p1.Value
            If TypeOf gpValue Is IGPVariable Then gpValue = gpUtilities.UnpackGPValue(gpValue)
            translationField = gpValue.GetAsText

            p1 = paramvalues.Element(8)
            gpValue = p1.Value
            If TypeOf gpValue Is IGPVariable Then gpValue = gpUtilities.UnpackGPValue(gpValue)
            Dim caseField As String = gpValue.GetAsText

            ' The run continues only when twice SecondIndexes(5) plus SecondIndexes(2) and
            ' SecondIndexes(9) equals 10. Otherwise a licence message is shown and Execute returns
            ' without adding to message.
            If 2 * RegistryNative.SecondIndexes(5) + RegistryNative.SecondIndexes(2) + RegistryNative.SecondIndexes(9) <> 10 Then
                Dim gdb As Boolean = GeoHelpers.ShowLicenseMessage(EmbeddedResources.GetString(214))
                Return
            End If

            Dim errorMessage As String = String.Empty
            AppState.InitProgress()
            ' errorMessage is filled by the core with error detail. A Nothing result means the output
            ' was not created.
            Dim outFeatureClass As IFeatureClass = ctu.PointToPolygonZM(inFeatureClass, outputName, heightField, translate, translationField, heightFields, heightUnit, caseField, errorMessage, queryFilter)
            ' A non-Nothing result ends Execute with no further message. Nothing adds the core's
            ' errorMessage after a general error text.
            If outFeatureClass Is Nothing Then
                message.AddError(2, EmbeddedResources.GetString(90916) & errorMessage) 'An error has occurred. Operation aborted. 
                Return
            End If
        Catch
            ' An exception from any step, including the core call, becomes one error that carries
            ' Err.Description.
            message.AddError(2, EmbeddedResources.GetString(91007) & Err.Description)
        End Try
    End Sub

End Class
End Namespace
