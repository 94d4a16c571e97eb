' Defines a geoprocessing tool that turns point features into polyline features carrying Z values,
' M values or both, taken from attribute fields of the points. The host reads ParameterInfo for
' nine positional parameters, calls Validate while they are edited, and calls Execute to run the
' tool. Validate and Execute both address parameters by index, so the order built in ParameterInfo
' must be kept. Validate shapes the output schema from the input's fields and the chosen option,
' and flags optional fields that the other choices make necessary. Execute checks that the chosen
' fields exist, joins their names into one string and hands the work to the interop core's
' PointToPolylineZM.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessor

Namespace AlviLor
Public Class ET_GPPointToPolylineZM
    Implements IGPFunction
    ''' <summary>
    ''' Scratch slot reused by Validate and Execute for each parameter value as it is unpacked;
    ''' every use assigns it first, so nothing left by an earlier call is read.
    ''' </summary>
    Private argValue As IGPValue
    ''' <summary>
    ''' Parameter definitions cached by Validate.
    ''' </summary>
    Private argArray As IArray
    ''' <summary>
    ''' Shared helper that validates, unpacks, packs, checks for and deletes geoprocessing values
    ''' for both Validate and Execute.
    ''' </summary>
    Private GPUtilities As ESRI.ArcGIS.Geoprocessing.GPUtilities = New ESRI.ArcGIS.Geoprocessing.GPUtilities
    ''' <summary>
    ''' Interop core object; IsLicensed and Execute each replace it with a new instance before
    ''' calling it.
    ''' </summary>
    Private etgpcore As GeoWizardsInterop.ETGW_CoreClass

#Region "IGPFunction Members"

    Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return GeoTools.EmbeddedResources.GetString(15353)  'Point To Polyline ZM
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Dim lg As Integer = 28
            Return GeoTools.NameFactory.CreateFunctionName(lg)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 2320
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The resource string is appended straight to the application directory, so it must
            ' supply its own leading path separator.
            Return My.Application.Info.DirectoryPath & GeoTools.EmbeddedResources.GetString(59519)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return GeoTools.EmbeddedResources.GetString(91317)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return GeoTools.EmbeddedResources.GetString(3009)  'PointToPolylineZM
        End Get
    End Property
    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Nothing here leaves the host to build its default parameter dialog.
            Return Nothing
        End Get
    End Property
    Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function
    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' A new core instance is created on every call, and the tool reports as licensed only when
        ' ET_Torbi, given a fixed argument, answers 101; any other answer returns False.
        etgpcore = New GeoWizardsInterop.ETGW_CoreClass
        If etgpcore.ET_Torbi(552988) = 101 Then Return True Else Return False
    End Function
    Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' One control UID is shared by every field-picker parameter (indices 2, 4, 5, 7 and
            ' 8).
            Dim uid As UID = New UIDClass
            Try
                uid.Value = GeoTools.EmbeddedResources.GetString(81937)
                ' The order of the Add calls fixes the indices Validate and Execute read: 0 input
                ' points, 1 output, 2 polyline ID field, 3 Z/M/ZM option, 4 Z field, 5 M field, 6
                ' stats flag, 7 length field, 8 text field.
                Dim paramNames As IArray = New ESRI.ArcGIS.esriSystem.Array
                Dim param As IGPParameterEdit

                '0
                param = New GPParameter
                Dim fcDomain1 As IGPFeatureClassDomain = New GPFeatureClassDomain
                ' Only point feature classes are accepted as input.
                fcDomain1.AddType(esriGeometryType.esriGeometryPoint)
                With param
                    .DataType = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerType
                    .Domain = fcDomain1
                    .Value = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayer()
                    .Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = GeoTools.EmbeddedResources.GetString(83567) 'Input Feature Class
                    .Name = GeoTools.EmbeddedResources.GetString(83594)  'InFeatureClass
                    .Enabled = True
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With
                paramNames.Add(param)

                '1
                param = New GPParameter()
                With param
                    ' The output is a DE feature class whose schema Validate rewrites once an
                    ' output path is given.
                    .DataType = New ESRI.ArcGIS.Geodatabase.DEFeatureClassType
                    .Value = New ESRI.ArcGIS.Geodatabase.DEFeatureClass
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                    .DisplayName = GeoTools.EmbeddedResources.GetString(83621)  'Output Feature Class
                    .Enabled = True
                    .Name = GeoTools.EmbeddedResources.GetString(83662)  'OutFeatureClass
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With
                paramNames.Add(param)

                '2
                param = New GPParameter()
                ' The polyline ID may be numeric or text, while the Z, M and length fields accept
                ' numeric types only.
                Dim field1 As IGPFieldDomain = New GPFieldDomain
                field1.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeSmallInteger)
                field1.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger)
                field1.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeSingle)
                field1.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble)
                field1.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeString)
                With param
                    .DataType = New ESRI.ArcGIS.Geodatabase.FieldType
                    .Domain = field1
                    .Value = New ESRI.ArcGIS.Geodatabase.Field
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = GeoTools.EmbeddedResources.GetString(91109) 'Polyline ID Field
                    .Enabled = True
                    ' The dependency on the input parameter's name makes the picker list fields of
                    ' the chosen input feature class.
                    .AddDependency(GeoTools.EmbeddedResources.GetString(83594))  'InFeatureClass
                    .Name = GeoTools.EmbeddedResources.GetString(91144)  'PolylineID
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    .ControlCLSID = uid
                End With
                paramNames.Add(param)

                '3
                param = New GPParameter()
                ' Each code uses the same resource string as name and value, so the text GetAsText
                ' returns is compared directly against these resources in Validate and Execute.
                Dim ZMvalue As IGPCodedValueDomain = New GPCodedValueDomain
                ZMvalue.AddStringCode(GeoTools.EmbeddedResources.GetString(49317), GeoTools.EmbeddedResources.GetString(49317)) 'Z
                ZMvalue.AddStringCode(GeoTools.EmbeddedResources.GetString(90527), GeoTools.EmbeddedResources.GetString(90527)) 'M
                ZMvalue.AddStringCode(GeoTools.EmbeddedResources.GetString(90717), GeoTools.EmbeddedResources.GetString(90717)) 'ZM
                With param
                    .DataType = New ESRI.ArcGIS.Geoprocessing.GPStringType
                    .Value = New ESRI.ArcGIS.Geoprocessing.GPString
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = GeoTools.EmbeddedResources.GetString(90469) 'Input Subtype
                    .Enabled = True
                    .Name = GeoTools.EmbeddedResources.GetString(90498)  'InputSubtype
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    .Domain = ZMvalue
                End With
                paramNames.Add(param)

                '4
                param = New GPParameter()
                Dim field2 As IGPFieldDomain = New GPFieldDomain
                field2.AddType(esriFieldType.esriFieldTypeSmallInteger)
                field2.AddType(esriFieldType.esriFieldTypeInteger)
                field2.AddType(esriFieldType.esriFieldTypeSingle)
                field2.AddType(esriFieldType.esriFieldTypeDouble)
                With param
                    .DataType = New ESRI.ArcGIS.Geodatabase.FieldType
                    .Domain = field2
                    .Value = New ESRI.ArcGIS.Geodatabase.Field
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = GeoTools.EmbeddedResources.GetString(90722) 'InputZField
                    .Enabled = True
                    .AddDependency(GeoTools.EmbeddedResources.GetString(83594))  'InFeatureClass
                    .Name = GeoTools.EmbeddedResources.GetString(90749)  'InputZField
                    ' Optional in the definition; Validate adds an error when it is left empty
                    ' while the option asks for Z.
                    .ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                    .ControlCLSID = uid
                End With
                paramNames.Add(param)

                '5
                param = New GPParameter()
                Dim field3 As IGPFieldDomain = New GPFieldDomain
                field3.AddType(esriFieldType.esriFieldTypeSmallInteger)
                field3.AddType(esriFieldType.esriFieldTypeInteger)
                field3.AddType(esriFieldType.esriFieldTypeSingle)
                field3.AddType(esriFieldType.esriFieldTypeDouble)
                With param
                    .DataType = New ESRI.ArcGIS.Geodatabase.FieldType
                    .Domain = field3
                    .Value = New ESRI.ArcGIS.Geodatabase.Field
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = GeoTools.EmbeddedResources.GetString(90776) 'InputMField
                    .Enabled = True
                    .AddDependency(GeoTools.EmbeddedResources.GetString(83594))  'InFeatureClass
                    .Name = GeoTools.EmbeddedResources.GetString(90803)  'InputMField
                    ' Optional in the definition; Validate adds an error when it is left empty
                    ' while the option asks for M.
                    .ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                    .ControlCLSID = uid
                End With
                paramNames.Add(param)

                '6
                param = New GPParameter()
                With param
                    .DataType = New ESRI.ArcGIS.Geoprocessing.GPBooleanType
                    .Value = New ESRI.ArcGIS.Geoprocessing.GPBoolean
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = GeoTools.EmbeddedResources.GetString(89813) 'OutputShapeStats
                    .Enabled = True
                    .Name = GeoTools.EmbeddedResources.GetString(89844)  'OutputShapeStats
                    ' When this flag is true, Validate requires the length field at index 7.
                    .ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                End With
                paramNames.Add(param)

                '7
                param = New GPParameter()
                Dim field4 As IGPFieldDomain = New GPFieldDomain
                field4.AddType(esriFieldType.esriFieldTypeSmallInteger)
                field4.AddType(esriFieldType.esriFieldTypeInteger)
                field4.AddType(esriFieldType.esriFieldTypeSingle)
                field4.AddType(esriFieldType.esriFieldTypeDouble)
                With param
                    .DataType = New ESRI.ArcGIS.Geodatabase.FieldType
                    .Domain = field4
                    .Value = New ESRI.ArcGIS.Geodatabase.Field
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = GeoTools.EmbeddedResources.GetString(89863) 'Output Length Field
                    .Enabled = True
                    .AddDependency(GeoTools.EmbeddedResources.GetString(83594))  'InFeatureClass
                    .Name = GeoTools.EmbeddedResources.GetString(89886) 'OutputLengthField
                    ' Required in practice only when the stats flag at index 6 is true.
                    .ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                    .ControlCLSID = uid
                End With
                paramNames.Add(param)

                '8
                param = New GPParameter()
                Dim field5 As IGPFieldDomain = New GPFieldDomain
                field5.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeSmallInteger)
                field5.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger)
                field5.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeSingle)
                field5.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble)
                ' Accepts numeric or text fields; Validate has no check for this parameter when it
                ' is empty.
                field5.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeString)
                With param
                    .DataType = New ESRI.ArcGIS.Geodatabase.FieldType
                    .Domain = field5
                    .Value = New ESRI.ArcGIS.Geodatabase.Field
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = GeoTools.EmbeddedResources.GetString(89909) 'OutputTextField
                    .Enabled = True
                    .AddDependency(GeoTools.EmbeddedResources.GetString(83594))  'InFeatureClass
                    .Name = GeoTools.EmbeddedResources.GetString(89930) 'OutputTextField
                    .ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                    .ControlCLSID = uid
                End With
                paramNames.Add(param)

                Return paramNames
            Catch
                ' Any failure while building the definitions returns Nothing instead of a partial
                ' array.
                Return Nothing
            End Try
        End Get
    End Property

    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim m_InFeatureClass As IFeatureClass = Nothing
        Dim gpMessages As IGPMessages
        gpMessages = New GPMessages
        Try
            GeoTools.GeoHelpers.FillValue()
            ' Definitions are built once and cached in the field, so later validation passes reuse
            ' the same objects.
            If argArray Is Nothing Then
                argArray = Me.IGPFunction_ParameterInfo
            End If
            ' The standard checks run first; the loop below only replaces the message at a given
            ' index, and the catch only adds one.
            gpMessages = GPUtilities.InternalValidate(argArray, paramvalues, updateValues, True, envMgr)

            Dim i As Integer
            ' The loop runs over the definition count and reads paramvalues at the same index, so
            ' both arrays must keep the same order.
            For i = 0 To argArray.Count - 1 Step 1
                Dim outParam As IGPParameter = argArray.Element(i)
                Dim inParam As IGPParameter = paramvalues.Element(i)
                argValue = GPUtilities.UnpackGPValue(inParam)
                Dim gpMessage As IGPMessage = gpMessages.GetMessage(i)

                ' Non-empty values may get schema work; empty ones are checked for whether another
                ' choice makes them necessary.
                If Not argValue.IsEmpty Then
                    If i = 0 Then
                        If GPUtilities.Exists(argValue) Then
                            Dim inOutString As String = argValue.GetAsText
                            If inOutString.Contains(GeoTools.EmbeddedResources.GetString(44921)) Then
                                inOutString = GeoTools.PathHelper.GetGdbPath(inOutString)
                            End If

                        End If
                    ElseIf i = 1 Then
                        '================================================================
                        'The Following handles the schema for the output feature class
                        '================================================================
                        Dim inputFeatureClass As String = argValue.GetAsText
                        ' If the output text contains the string from resource 44921, it is
                        ' reduced to its geodatabase path before the workspace type is looked up.
                        If inputFeatureClass.Contains(GeoTools.EmbeddedResources.GetString(44921)) Then
                            inputFeatureClass = GeoTools.PathHelper.GetGdbPath(inputFeatureClass)
                        End If

                        'Grab the Subtype
                        Dim SubtypeValue As String = GeoTools.WorkspaceHelpers.GetWorkspaceType(inputFeatureClass)
                        ' An empty workspace type skips the schema work, leaving the output value
                        ' as it was entered.
                        If SubtypeValue <> String.Empty Then
                            'Grab the input feature class of the input feature layer for the in memory out
                            Dim igpInfeature As IGPValue = GPUtilities.UnpackGPValue(paramvalues.Element(0))
                            Dim inputDETbl As IDETable = GPUtilities.DecodeDETable(igpInfeature)
                            ' Without a decodable input table the loop ends, so later parameters
                            ' get no custom checks on this pass.
                            If inputDETbl Is Nothing Then Exit For

                            Dim feaDsClass As IDEFeatureClass = inputDETbl
                            Dim editInputFields As IFieldsEdit = inputDETbl.Fields
                            ' The fields are cloned so the edits below never touch the input's own
                            ' field collection.
                            Dim editInputFieldsClone As IClone = editInputFields
                            Dim editInFields As IFieldsEdit = editInputFieldsClone.Clone
                            Dim newOutFields As IFields = Nothing
                            'Make A New Fields Collection and go through the add and drop process
                            'Depending on the input Subtype:
                            If SubtypeValue = GeoTools.EmbeddedResources.GetString(45194) Then
                                ' Each recognized workspace type maps the cloned fields to its own
                                ' field set; any other type leaves newOutFields as Nothing until
                                ' the error below.
                                newOutFields = GeoTools.WorkspaceHelpers.GetStandardFields(editInFields, Nothing)
                            ElseIf SubtypeValue = GeoTools.EmbeddedResources.GetString(45304) Then
                                newOutFields = GeoTools.WorkspaceHelpers.GetWorkstationFields(editInFields)
                            Else
                                ' An unrecognized workspace type replaces this parameter's message
                                ' with an error and ends the loop, so the output schema is not
                                ' rewritten.
                                gpMessages.ReplaceError(i, 2, outParam.DisplayName & GeoTools.EmbeddedResources.GetString(84198))
                                Exit For
                            End If

                            'If we had to update the editInFields then use the update:
                            If Not newOutFields Is Nothing Then
                                ' A returned field set replaces the clone; Nothing keeps the clone
                                ' as it is.
                                editInFields = newOutFields
                            End If
                            ' The field named by resource 46617 is added as an integer only when
                            ' absent, so the output never gets it twice.
                            Dim pointIDFnd As Long = editInFields.FindField(GeoTools.EmbeddedResources.GetString(46617)) ' = if not found -1
                            If pointIDFnd = (-1) Then
                                'If the field was not found then add it
                                Dim outFLoIDField As IFieldEdit = New Field
                                outFLoIDField.Name = GeoTools.EmbeddedResources.GetString(46617)
                                outFLoIDField.Type = esriFieldType.esriFieldTypeInteger
                                editInFields.AddField(outFLoIDField)
                            End If

                            ' The option is read from index 3 even if it is empty; an empty or
                            ' unmatched text sets neither HasZ nor HasM.
                            Dim igpZ As IGPParameter = paramvalues.Element(3)
                            Dim igpValueZ As IGPValue = GPUtilities.UnpackGPValue(igpZ)
                            Dim valueZ As String = igpValueZ.GetAsText
                            'Decide the Output Feature Type:
                            editInputFieldsClone = argValue
                            ' The output value is cloned and treated as a DE feature class so its
                            ' shape type can be set to polyline, whatever the input geometry.
                            Dim gpoutFC As IGPValue = editInputFieldsClone.Clone
                            Dim outPointFC As IDEFeatureClass = gpoutFC
                            outPointFC.ShapeType = esriGeometryType.esriGeometryPolyline
                            ' Example: choosing the ZM code sets both HasZ and HasM, the Z code
                            ' sets only HasZ, and the M code sets only HasM.
                            If valueZ = GeoTools.EmbeddedResources.GetString(49317) Then 'Z includes Point Z features
                                outPointFC.HasZ = True
                            ElseIf valueZ = GeoTools.EmbeddedResources.GetString(90527) Then 'M includes Point M features
                                outPointFC.HasM = True
                            ElseIf valueZ = GeoTools.EmbeddedResources.GetString(90717) Then 'ZM includes Point Z and M features
                                outPointFC.HasZ = True
                                outPointFC.HasM = True
                            End If
                            inputDETbl = outPointFC
                            ' The rewritten fields go onto the cloned output, which is packed back
                            ' into parameter 1's value; this is how the host sees the output
                            ' schema.
                            inputDETbl.Fields = editInFields
                            gpoutFC = inputDETbl
                            GPUtilities.PackGPValue(gpoutFC, inParam)
                        End If
                    ElseIf i = 2 Then
                        'Nothing Here
                    ElseIf i = 3 Then
                        'Nothing Here
                    ElseIf i = 4 Then
                        'Nothing Here

                    ElseIf i = 5 Then
                        'Nothing Here
                    ElseIf i = 6 Then
                        'Nothing Here
                    ElseIf i = 7 Then
                        'Nothing Here
                    End If

                Else
                    ' An empty Z field is an error only when the option at index 3 is Z or ZM;
                    ' with M alone it is allowed.
                    If i = 4 Then
                        Dim valueInputField As IGPParameter = paramvalues.Element(3)
                        Dim igpInputValueM As IGPValue = GPUtilities.UnpackGPValue(valueInputField)
                        Dim valueM As String = igpInputValueM.GetAsText
                        If valueM = GeoTools.EmbeddedResources.GetString(49317) Or valueM = GeoTools.EmbeddedResources.GetString(90717) Then   'Z includes Point Z features or ZM includes Point ZM
                            gpMessages.ReplaceError(i, 2, outParam.DisplayName & GeoTools.EmbeddedResources.GetString(90830))
                        End If
                    ElseIf i = 5 Then
                        ' An empty M field is an error only when the option at index 3 is M or ZM;
                        ' with Z alone it is allowed.
                        Dim valueMField As IGPParameter = paramvalues.Element(3)
                        Dim igpInputValueM As IGPValue = GPUtilities.UnpackGPValue(valueMField)
                        Dim valueM As String = igpInputValueM.GetAsText
                        If valueM = GeoTools.EmbeddedResources.GetString(90527) Or valueM = GeoTools.EmbeddedResources.GetString(90717) Then    'M includes Point M features or ZM includes Point ZM
                            gpMessages.ReplaceError(i, 2, outParam.DisplayName & GeoTools.EmbeddedResources.GetString(90830))
                        End If
                    ElseIf i = 7 Then
                        ' An empty length field is an error only when the stats flag at index 6 is
                        ' true.
                        Dim valueOutputStatsField As IGPParameter = paramvalues.Element(6)
                        Dim igpValueOutputStatsField As IGPValue = GPUtilities.UnpackGPValue(valueOutputStatsField)
                        Dim gpoOutputStatsField As IGPBoolean = igpValueOutputStatsField
                        Dim boolOutputStatsField As Boolean = gpoOutputStatsField.Value
                        If boolOutputStatsField = True Then
                            gpMessages.ReplaceError(i, 2, outParam.DisplayName & GeoTools.EmbeddedResources.GetString(90830))
                        End If
                    End If
                End If
            Next i

            Return gpMessages

        Catch
            ' Any exception adds one general error carrying the exception text between two
            ' resource strings, and returns the messages gathered so far.
            gpMessages.AddError(2, GeoTools.EmbeddedResources.GetString(83009) & Err.Description & GeoTools.EmbeddedResources.GetString(83016))
            Return gpMessages
        End Try
    End Function
    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute

        Dim m_InFeatureClass As IFeatureClass = Nothing
        Dim m_OutFeatureClass As IFeatureClass
        Dim inPolylineIDField As String = String.Empty
        Dim ZorM_Option As IGPBoolean
        Dim ZorM As Boolean
        ' Stays empty unless the option at index 3 matches one of the three codes checked below.
        Dim comRoutes As String = String.Empty


        Try
            etgpcore = New GeoWizardsInterop.ETGW_CoreClass
            ' A local argArray holds the runtime values; the field keeps the cached definitions.
            Dim argArray As IArray = paramvalues
            ' Each parameter is read by index and, if it is a variable, unpacked to its underlying
            ' value before use.
            Dim doInParam As IGPParameter = argArray.Element(0)
            argValue = doInParam.Value
            If TypeOf argValue Is IGPVariable Then
                argValue = GPUtilities.UnpackGPValue(argValue)
            End If
            Dim pQueryFilter As IQueryFilter = Nothing
            ' Decodes the input layer into its feature class and any query filter; the filter is
            ' passed on unchanged to the core call.
            GPUtilities.DecodeFeatureLayer(argValue, m_InFeatureClass, pQueryFilter)

            doInParam = argArray.Element(1)
            argValue = doInParam.Value
            If TypeOf argValue Is IGPVariable Then
                argValue = GPUtilities.UnpackGPValue(argValue)
            End If
            Dim outFCName As String = argValue.GetAsText
            Dim geoProcessor As IGeoProcessorSettings = envMgr
            ' An existing output is deleted only when the overwrite setting is on. Otherwise an
            ' error is added and the run stops.
            If GPUtilities.Exists(argValue) Then
                If geoProcessor.OverwriteOutput = True Then
                    message.AddWarning(outFCName & GeoTools.EmbeddedResources.GetString(83035))
                    GPUtilities.Delete(argValue)
                Else
                    message.AddError(2, outFCName & GeoTools.EmbeddedResources.GetString(83098))
                    Exit Sub
                End If
            End If

            doInParam = argArray.Element(2)
            argValue = doInParam.Value
            If TypeOf argValue Is IGPVariable Then
                argValue = GPUtilities.UnpackGPValue(argValue)
            End If
            inPolylineIDField = argValue.GetAsText

            doInParam = argArray.Element(3)
            argValue = doInParam.Value
            If TypeOf argValue Is IGPVariable Then
                argValue = GPUtilities.UnpackGPValue(argValue)
            End If
            Dim inCFType As String = argValue.GetAsText

            doInParam = argArray.Element(4)
            argValue = doInParam.Value
            If TypeOf argValue Is IGPVariable Then
                argValue = GPUtilities.UnpackGPValue(argValue)
            End If
            Dim inZField As String = argValue.GetAsText

            doInParam = argArray.Element(5)
            argValue = doInParam.Value
            If TypeOf argValue Is IGPVariable Then
                argValue = GPUtilities.UnpackGPValue(argValue)
            End If
            Dim inMField As String = argValue.GetAsText

            ' The option decides which fields must exist in the input and builds comRoutes.
            ' Example: ZM with Z field ELEV and M field MEAS gives ELEV, the separator from
            ' resource 45876, then MEAS; Z gives just ELEV. An unmatched option checks no field.
            If inCFType = GeoTools.EmbeddedResources.GetString(90717) Then    'ZM includes Point Z and M features
                Dim FoFIDX As Integer = m_InFeatureClass.FindField(inZField) 'if not found = -1
                Dim fieldPointIndex2 As Integer = m_InFeatureClass.FindField(inMField) ' if not found = -1
                ' Either missing field stops the run with a single error, before anything is
                ' written.
                If FoFIDX = -1 Or fieldPointIndex2 = -1 Then
                    message.AddError(2, GeoTools.EmbeddedResources.GetString(90867))    'An input field was not found
                    Exit Sub
                Else
                    comRoutes = inZField & GeoTools.EmbeddedResources.GetString(45876) & inMField
                End If
            ElseIf inCFType = GeoTools.EmbeddedResources.GetString(49317) Then    'Z includes Point Z features
                Dim FoFIDX As Integer = m_InFeatureClass.FindField(inZField) 'if not found = -1
                If FoFIDX = -1 Then
                    message.AddError(2, GeoTools.EmbeddedResources.GetString(90867))    'An input field was not found
                    Exit Sub
                Else
                    comRoutes = inZField
                End If
            ElseIf inCFType = GeoTools.EmbeddedResources.GetString(90527) Then    'M includes Point M features
                Dim fieldPointIndex2 As Integer = m_InFeatureClass.FindField(inMField) ' if not found = -1
                If fieldPointIndex2 = -1 Then
                    message.AddError(2, GeoTools.EmbeddedResources.GetString(90867))    'An input field was not found
                    Exit Sub
                Else
                    comRoutes = inMField
                End If
            End If

            doInParam = argArray.Element(6)
            argValue = doInParam.Value
            If TypeOf argValue Is IGPVariable Then
                argValue = GPUtilities.UnpackGPValue(argValue)
            End If
            ' Parameter 6 must hold a GP Boolean; the cast throws otherwise, and the catch reports
            ' it.
            ZorM_Option = argValue
            ZorM = ZorM_Option.Value

            doInParam = argArray.Element(7)
            argValue = doInParam.Value
            If TypeOf argValue Is IGPVariable Then
                argValue = GPUtilities.UnpackGPValue(argValue)
            End If
            Dim inLengthField As String = argValue.GetAsText

            doInParam = argArray.Element(8)
            argValue = doInParam.Value
            If TypeOf argValue Is IGPVariable Then
                argValue = GPUtilities.UnpackGPValue(argValue)
            End If
            Dim inTextField As String = argValue.GetAsText

            ' The run continues only when twice entry 5 plus entries 2 and 9 of SecondIndexes
            ' equals 10; otherwise a message is shown and the method returns without adding a GP
            ' error.
            If Not (2 * GeoTools.RegistryNative.SecondIndexes(5) + GeoTools.RegistryNative.SecondIndexes(2) + GeoTools.RegistryNative.SecondIndexes(9) = 10) Then
                GeoTools.GeoHelpers.ShowLicenseMessage(GeoTools.EmbeddedResources.GetString(214))
                Exit Sub
            End If
            Dim resErrorMessage As String = String.Empty
            ' Progress is set up right before the long core call.
            GeoTools.AppState.InitProgress()
            ' The core does the conversion. It receives the option text, the joined field string
            ' and the query filter, and reports problems through resErrorMessage.
            m_OutFeatureClass = etgpcore.PointToPolylineZM(m_InFeatureClass, outFCName, inPolylineIDField, ZorM, inLengthField, comRoutes, inCFType, inTextField, resErrorMessage, pQueryFilter)

            ' Nothing back means failure: the core's own message is appended to a general error.
            If m_OutFeatureClass Is Nothing = True Then
                message.AddError(2, GeoTools.EmbeddedResources.GetString(91370) & resErrorMessage)
                Exit Sub
            End If
        Catch
            ' Any exception becomes one error carrying Err.Description; by this point an existing
            ' output may already have been deleted under the overwrite setting.
            message.AddError(2, GeoTools.EmbeddedResources.GetString(91465) & Err.Description)
        End Try

    End Sub

#End Region
End Class
End Namespace
