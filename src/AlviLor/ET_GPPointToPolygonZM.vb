Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geometry
Imports GeoTools

Namespace AlviLor
''' <summary>
''' Geoprocessing function that builds polygons from point features. Validate and Execute read
''' parameters by position: 0 input points, 1 output, 2 height field, 3 height unit, 4 min height, 5
''' max height, 6 translate flag, 7 translation value, 8 case field. Reordering ParameterInfo breaks
''' both.
''' </summary>
Public Class ET_GPPointToPolygonZM
    Implements IGPFunction

    ''' <summary>
    ''' Scratch value that each parameter read overwrites. Treat it as valid only right after it is
    ''' assigned.
    ''' </summary>
    Private ctr As IGPValue
    ''' <summary>
    ''' Holds the parameter definitions once Validate has run. After Execute it holds the runtime
    ''' values instead.
    ''' </summary>
    Private cts As IArray
    Private ctt As GPUtilities = New GPUtilities
    Private ctu As GeoWizardsInterop.ETGW_CoreClass


    Private ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return EmbeddedResources.GetString(15526) 'Point To Polygon (Z/M)
        End Get
    End Property

    Private ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return CType(NameFactory.CreateFunctionName(29), ESRI.ArcGIS.esriSystem.IName)
        End Get
    End Property

    Private ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 2300
        End Get
    End Property

    Private ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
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
            Return EmbeddedResources.GetString(3054) 'PointToPolygonZM
        End Get
    End Property

    Private ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            DialogCLSID = Nothing
        End Get
    End Property

    Private Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        GetRenderer = Nothing

    End Function

    Private Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ctu = New GeoWizardsInterop.ETGW_CoreClass
        If ctu.ET_Torbi(552988) = 101 Then
            IsLicensed = True
        Else
            IsLicensed = False
        End If

    End Function

    ''' <summary>
    ''' Built fresh on every call. Any exception returns Nothing rather than a partial list.
    ''' </summary>
    Private ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' One control UID, reused by every field parameter (2, 4, 5, 7, 8).
            Dim ctv As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            Try
                ctv.Value = EmbeddedResources.GetString(81937) 'esriGeoprocessing.GPFeatureLayer
                Dim ctw As IArray = New ESRI.ArcGIS.esriSystem.ArrayClass
                Dim ctx As IGPParameterEdit = New GPParameterClass

                Dim cty As IGPFeatureClassDomain = New GPFeatureClassDomainClass
                cty.AddType(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint)
                ctx.DataType = New GPFeatureLayerType
                ctx.Domain = cty
                ctx.Value = New GPFeatureLayer
                ctx.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                ctx.DisplayName = EmbeddedResources.GetString(83567) 'Input Point Features
                ctx.Name = EmbeddedResources.GetString(83594) 'in_point_features
                ctx.Enabled = True
                ctx.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                ctw.Add(ctx)

                ctx = New GPParameterClass
                ctx.DataType = New DEFeatureClassType
                ctx.Value = New DEFeatureClass
                ctx.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionOutput
                ctx.DisplayName = EmbeddedResources.GetString(83621) 'Output Polygon Features
                ctx.Enabled = True
                ctx.Name = EmbeddedResources.GetString(83662) 'out_polygon_features
                ctx.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                ctw.Add(ctx)

                ctx = New GPParameterClass
                ctx.DataType = New FieldType
                Dim ctz As IGPFieldDomain = New GPFieldDomainClass
                ctz.AddType(esriFieldType.esriFieldTypeSmallInteger)
                ctz.AddType(esriFieldType.esriFieldTypeInteger)
                ctz.AddType(esriFieldType.esriFieldTypeSingle)
                ctz.AddType(esriFieldType.esriFieldTypeDouble)
                ' Unlike the min, max and translation fields, the height field also accepts text
                ' fields.
                ctz.AddType(esriFieldType.esriFieldTypeString)
                ctx.Domain = ctz
                ctx.Value = New Field
                ctx.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                ctx.DisplayName = EmbeddedResources.GetString(89749) 'Height Field
                ctx.Enabled = True
                ' Depends on the input layer, so the field list is filled from the chosen point
                ' features.
                ctx.AddDependency(EmbeddedResources.GetString(83594)) 'in_point_features
                ctx.Name = EmbeddedResources.GetString(89782) 'Height_Field
                ctx.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                ctx.ControlCLSID = ctv
                ctw.Add(ctx)

                ctx = New GPParameterClass
                ctx.DataType = New ESRI.ArcGIS.Geoprocessing.GPStringType
                ctx.Value = New ESRI.ArcGIS.Geoprocessing.GPString
                ctx.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                ctx.DisplayName = EmbeddedResources.GetString(90469) 'Height Unit
                ctx.Enabled = True
                ctx.Name = EmbeddedResources.GetString(90498) 'Height_Unit
                ctx.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                Dim cua As IGPCodedValueDomain = New ESRI.ArcGIS.Geoprocessing.GPCodedValueDomain
                ' Code and display text are the same string. GetAsText therefore returns exactly
                ' the text that Validate and Execute compare against, so all three places must
                ' change together.
                cua.AddStringCode(EmbeddedResources.GetString(49317), EmbeddedResources.GetString(49317)) 'Z
                cua.AddStringCode(EmbeddedResources.GetString(90527), EmbeddedResources.GetString(90527)) 'M
                cua.AddStringCode(EmbeddedResources.GetString(90717), EmbeddedResources.GetString(90717)) 'ZM
                ctx.Domain = cua
                ctw.Add(ctx)

                ctx = New GPParameterClass
                ctx.DataType = New FieldType

                ctz = New GPFieldDomainClass
                ctz.AddType(esriFieldType.esriFieldTypeSmallInteger)
                ctz.AddType(esriFieldType.esriFieldTypeInteger)
                ctz.AddType(esriFieldType.esriFieldTypeSingle)
                ctz.AddType(esriFieldType.esriFieldTypeDouble)
                ctx.Domain = ctz
                ctx.Value = New Field
                ctx.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                ctx.DisplayName = EmbeddedResources.GetString(90722) 'Min Height
                ctx.Enabled = True
                ctx.AddDependency(EmbeddedResources.GetString(83594)) 'in_point_features
                ctx.Name = EmbeddedResources.GetString(90749) 'Min_Height
                ' Optional to the framework. Validate makes this one required when the unit is Z
                ' or ZM.
                ctx.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional
                ctx.ControlCLSID = ctv
                ctw.Add(ctx)

                ctx = New GPParameterClass
                ctx.DataType = New FieldType

                ctz = New ESRI.ArcGIS.Geoprocessing.GPFieldDomain
                ctz.AddType(esriFieldType.esriFieldTypeSmallInteger)
                ctz.AddType(esriFieldType.esriFieldTypeInteger)
                ctz.AddType(esriFieldType.esriFieldTypeSingle)
                ctz.AddType(esriFieldType.esriFieldTypeDouble)
                ctx.Domain = ctz
                ctx.Value = New Field
                ctx.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                ctx.DisplayName = EmbeddedResources.GetString(90776) 'Max Height
                ctx.Enabled = True
                ctx.AddDependency(EmbeddedResources.GetString(83594)) 'in_point_features
                ctx.Name = EmbeddedResources.GetString(90803) 'Max_Height
                ' Optional to the framework. Validate makes this one required when the unit is M
                ' or ZM.
                ctx.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional
                ctx.ControlCLSID = ctv
                ctw.Add(ctx)

                ctx = New GPParameterClass

                ctx.DataType = New GPBooleanType
                ctx.Value = New GPBoolean
                ctx.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                ctx.DisplayName = EmbeddedResources.GetString(89813) 'Translate to Origin
                ctx.Enabled = True
                ctx.Name = EmbeddedResources.GetString(89844) 'TranslatetoOrigin
                ctx.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional

                ctw.Add(ctx)

                ctx = New GPParameterClass
                ctx.DataType = New FieldType
                ctz = New ESRI.ArcGIS.Geoprocessing.GPFieldDomain
                ctz.AddType(esriFieldType.esriFieldTypeSmallInteger)
                ctz.AddType(esriFieldType.esriFieldTypeInteger)
                ctz.AddType(esriFieldType.esriFieldTypeSingle)
                ctz.AddType(esriFieldType.esriFieldTypeDouble)
                ctx.Domain = ctz
                ctx.Value = New Field
                ctx.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                ctx.DisplayName = EmbeddedResources.GetString(89863) 'Translation Value
                ctx.Enabled = True
                ctx.AddDependency(EmbeddedResources.GetString(83594)) 'in_point_features
                ctx.Name = EmbeddedResources.GetString(89886) 'TranslationValue
                ' Optional to the framework. Validate makes this one required when Translate to
                ' Origin is checked.
                ctx.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional
                ctx.ControlCLSID = ctv
                ctw.Add(ctx)

                ctx = New GPParameterClass
                ctx.DataType = New FieldType

                ctz = New ESRI.ArcGIS.Geoprocessing.GPFieldDomain
                ctz.AddType(esriFieldType.esriFieldTypeSmallInteger)
                ctz.AddType(esriFieldType.esriFieldTypeInteger)
                ctz.AddType(esriFieldType.esriFieldTypeSingle)
                ctz.AddType(esriFieldType.esriFieldTypeDouble)
                ctz.AddType(esriFieldType.esriFieldTypeString)
                ctx.Domain = ctz
                ctx.Value = New Field
                ctx.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                ctx.DisplayName = EmbeddedResources.GetString(89909) 'Case Field
                ctx.Enabled = True
                ctx.AddDependency(EmbeddedResources.GetString(83594)) 'in_point_features
                ctx.Name = EmbeddedResources.GetString(89930) 'Case_Field
                ctx.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional
                ctx.ControlCLSID = ctv
                ctw.Add(ctx)

                ParameterInfo = ctw
            Catch
                ParameterInfo = Nothing
            End Try
        End Get
    End Property

    Private Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, _
                ByVal updateValues As Boolean, _
                ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) _
                As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate

        Dim i As Integer
        Dim errMsg As IGPMessage
        Dim msgs As IGPMessages = New ESRI.ArcGIS.Geodatabase.GPMessages
        Dim p1 As IGPParameter
        Dim pv As IGPParameter
        Dim iwf As String = String.Empty
        Try
            GeoHelpers.FillValue()
            ' Definitions are built once and cached here. The loop below walks them in step with
            ' paramvalues.
            If cts Is Nothing Then
                cts = ParameterInfo
            End If

            'First, perform the system level validations
            msgs = ctt.InternalValidate(cts, paramvalues, updateValues, True, envMgr)

            ' Finally, let's do our own additional validations

            For i = 0 To cts.Count - 1
                p1 = cts.Element(i)
                pv = paramvalues.Element(i)
                ctr = ctt.UnpackGPValue(pv)
                errMsg = msgs.GetMessage(i)

                ' Checks on supplied values run here; the checks on missing values are in the Else
                ' branch.
                If Not ctr.IsEmpty() Then 'User must have set a value
                    If i = 0 Then
                        If ctt.Exists(ctr) Then
                            Dim iwg As String = ctr.GetAsText()
                            If iwg.Contains(EmbeddedResources.GetString(44921)) Then iwg = PathHelper.GetGdbPath(iwg) 'FileGDB
                        End If
                    ElseIf i = 1 Then
                        ' A path containing the FileGDB marker is reduced to its geodatabase path
                        ' first, so the workspace type can be recognised.
                        Dim iwg As String = ctr.GetAsText()
                        If iwg.Contains(EmbeddedResources.GetString(44921)) Then iwg = PathHelper.GetGdbPath(iwg) 'FileGDB
                        Dim iwh As String = WorkspaceHelpers.GetWorkspaceType(iwg)
                        ' An unrecognised workspace leaves the output description untouched.
                        If Not iwh = String.Empty Then
                            Dim pv0 As IGPParameter = paramvalues.Element(0)
                            Dim iwj As IGPValue = ctt.UnpackGPValue(pv0)
                            Dim iwk As IDETable = ctt.DecodeDETable(iwj)
                            ' Exit For also skips the later missing-value checks for parameters 4,
                            ' 5 and 7 in this pass.
                            If iwk Is Nothing Then Exit For
                            Dim dbt As IDEFeatureClass = CType(iwk, IDEFeatureClass)
                            Dim iwm As IFieldsEdit = CType(iwk.Fields, IFieldsEdit)
                            Dim iwn As IClone = iwm
                            ' Fields are edited on a clone so the input layer's own field set is
                            ' not changed.
                            Dim iwo As IFieldsEdit = CType(iwn.Clone, IFieldsEdit)
                            Dim dbu As IFields = Nothing
                            ' Each of the two known workspace kinds gets its own field-name check.
                            ' Any other kind reports an error on the output and ends the loop.
                            Select Case iwh
                                Case EmbeddedResources.GetString(45194)
                                    dbu = WorkspaceHelpers.GetStandardFields(CType(iwo, IFields), Nothing)
                                Case EmbeddedResources.GetString(45304)
                                    dbu = WorkspaceHelpers.GetWorkstationFields(CType(iwo, IFields))
                                Case Else
                                    msgs.ReplaceError(i, 2, p1.DisplayName & EmbeddedResources.GetString(84198)) 'uses unkown method argument.
                                    Exit For
                            End Select
                            If Not dbu Is Nothing Then iwo = CType(dbu, IFieldsEdit)
                            ' FindField gives -1 when the field is absent. A HEIGHT integer field
                            ' is then added so the output schema shows it.
                            Dim dbv As Long = iwo.FindField(EmbeddedResources.GetString(46617))
                            If dbv = -1 Then
                                Dim iwp As IFieldEdit = New FieldClass
                                iwp.Name = EmbeddedResources.GetString(46617) 'HEIGHT
                                iwp.Type = esriFieldType.esriFieldTypeInteger
                                iwo.AddField(iwp)
                            End If
                            ' Parameter 3 holds the unit text, one of the coded values set in
                            ' ParameterInfo.
                            Dim pv3 As IGPParameter = paramvalues.Element(3)
                            Dim dbw As IGPValue = ctt.UnpackGPValue(pv3)
                            Dim dbx As String = dbw.GetAsText
                            ' Clones the output's current value and reshapes it: polygon geometry,
                            ' the input's checked fields, and Z and/or M flags. It is then packed
                            ' back into the output parameter.
                            Dim iwq As IClone = ctr
                            Dim dby As IGPValue = iwq.Clone
                            Dim dbz As IDEFeatureClass = CType(dby, IDEFeatureClass)
                            dbz.ShapeType = esriGeometryType.esriGeometryPolygon
                            ' Text that matches none of the three codes leaves HasZ and HasM as
                            ' they were.
                            Select Case dbx
                                Case EmbeddedResources.GetString(49317) 'Z
                                    dbz.HasZ = True
                                Case EmbeddedResources.GetString(90527) 'M
                                    dbz.HasM = True
                                Case EmbeddedResources.GetString(90717) 'ZM
                                    dbz.HasZ = True
                                    dbz.HasM = True
                            End Select
                            iwk = CType(dbz, IDETable)
                            iwk.Fields = iwo
                            dby = CType(iwk, IGPValue)
                            ctt.PackGPValue(dby, pv)
                        End If
                    ElseIf i = 2 Then
                    ElseIf i = 3 Then
                    ElseIf i = 4 Then
                    ElseIf i = 5 Then
                    ElseIf i = 6 Then
                    ElseIf i = 7 Then
                    End If

                Else 'User has not set a value

                    ' Min height feeds Z, so it is required for Z and ZM.
                    If i = 4 Then
                        Dim pv3 As IGPParameter = paramvalues.Element(3)
                        Dim dcx As IGPValue = ctt.UnpackGPValue(pv3)
                        Dim iws As String = dcx.GetAsText
                        If iws = EmbeddedResources.GetString(49317) Or iws = EmbeddedResources.GetString(90717) Then 'Z, ZM
                            msgs.ReplaceError(i, 2, p1.DisplayName & EmbeddedResources.GetString(90830))
                        End If
                    ElseIf i = 5 Then
                        ' Max height feeds M, so it is required for M and ZM.
                        Dim pv3 As IGPParameter = paramvalues.Element(3)
                        Dim dcx As IGPValue = ctt.UnpackGPValue(pv3)
                        Dim iws As String = dcx.GetAsText
                        If iws = EmbeddedResources.GetString(90527) Or iws = EmbeddedResources.GetString(90717) Then 'M, ZM
                            msgs.ReplaceError(i, 2, p1.DisplayName & EmbeddedResources.GetString(90830))
                        End If
                    ElseIf i = 7 Then
                        ' A translation value is required only when parameter 6 is checked.
                        Dim pv6 As IGPParameter = paramvalues.Element(6)
                        Dim dbf As IGPValue = ctt.UnpackGPValue(pv6)
                        Dim dbg As IGPBoolean = CType(dbf, IGPBoolean)
                        Dim dch As Boolean = dbg.Value
                        If dch = True Then
                            msgs.ReplaceError(i, 2, p1.DisplayName & EmbeddedResources.GetString(90830))
                        End If
                    End If

                End If
            Next i
            Validate = msgs
        Catch
            ' Any exception becomes a single error message instead of escaping to the framework.
            msgs.AddError(2, EmbeddedResources.GetString(83009) & Err.Description & EmbeddedResources.GetString(83016))
            Validate = msgs
        End Try

    End Function

    Private Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, _
                ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, _
                ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, _
                ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim eef As IFeatureClass = Nothing

        Dim gwsettings As IGeoProcessorSettings
        Dim cth As IGPBoolean
        Dim ctoo As Boolean
        Dim p1 As IGPParameter
        Dim eeb As String
        Dim eec As String = String.Empty
        Dim eed As String
        Dim eee As String
        Dim ctf As String = String.Empty
        Dim ctg As String = String.Empty

        Try
            ctu = New GeoWizardsInterop.ETGW_CoreClass
            ' From here cts is a local holding the runtime values; the field keeps the definitions
            ' that Validate cached.
            Dim cts As IArray = paramvalues
            'Get the input feature class
            p1 = cts.Element(0)
            ctr = p1.Value
            If TypeOf ctr Is IGPVariable Then ctr = ctt.UnpackGPValue(ctr)
            Dim efk As IQueryFilter = Nothing
            ctt.DecodeFeatureLayer(ctr, eef, efk)

            p1 = cts.Element(1)
            ctr = p1.Value
            If TypeOf ctr Is IGPVariable Then ctr = ctt.UnpackGPValue(ctr)
            eeb = ctr.GetAsText
            gwsettings = envMgr
            If ctt.Exists(ctr) Then
                ' With overwrite on, the existing output is deleted first so the new class can
                ' take its name.
                If gwsettings.OverwriteOutput = True Then
                    message.AddWarning(eeb & EmbeddedResources.GetString(83035)) 'already exists. It will be overwritten.
                    ctt.Delete(ctr)
                Else
                    message.AddError(2, eeb & EmbeddedResources.GetString(83098)) 'already exists
                    Return
                End If
            End If

            p1 = cts.Element(2)
            ctr = p1.Value
            If TypeOf ctr Is IGPVariable Then ctr = ctt.UnpackGPValue(ctr)
            ctf = ctr.GetAsText

            p1 = cts.Element(3)
            ctr = p1.Value
            If TypeOf ctr Is IGPVariable Then ctr = ctt.UnpackGPValue(ctr)
            Dim cti As String = ctr.GetAsText

            ' Parameter 4 is the min height field, used for Z.
            p1 = cts.Element(4)
            ctr = p1.Value
            If TypeOf ctr Is IGPVariable Then ctr = ctt.UnpackGPValue(ctr)
            eed = ctr.GetAsText

            ' Parameter 5 is the max height field, used for M.
            p1 = cts.Element(5)
            ctr = p1.Value
            If TypeOf ctr Is IGPVariable Then ctr = ctt.UnpackGPValue(ctr)
            ctg = ctr.GetAsText

            ' eec names the field(s) the core reads heights from. For ZM both fields must exist
            ' and are joined with the separator resource, e.g. min field, separator, max field.
            If cti = EmbeddedResources.GetString(90717) Then 'ZM
                Dim efg As Integer = eef.FindField(eed)
                Dim efh As Integer = eef.FindField(ctg)
                If efg = -1 Or efh = -1 Then
                    message.AddError(2, EmbeddedResources.GetString(90867))
                    Return
                End If
                eec = eed & EmbeddedResources.GetString(45876) & ctg
            ElseIf cti = EmbeddedResources.GetString(49317) Then 'Z
                Dim efg As Integer = eef.FindField(eed)
                If efg = -1 Then
                    message.AddError(2, EmbeddedResources.GetString(90867))
                    Return
                End If
                eec = eed
            ElseIf cti = EmbeddedResources.GetString(90527) Then 'M
                Dim efh As Integer = eef.FindField(ctg)
                If efh = -1 Then
                    message.AddError(2, EmbeddedResources.GetString(90867))
                    Return
                End If
                eec = ctg
            End If

            p1 = cts.Element(6)
            ctr = p1.Value
            If TypeOf ctr Is IGPVariable Then ctr = ctt.UnpackGPValue(ctr)
            ' Parameter 6 is always a boolean value, so the cast holds for the declared type.
            cth = CType(ctr, IGPBoolean)
            ctoo = cth.Value

            p1 = cts.Element(7)
            ctr = p1.Value
            If TypeOf ctr Is IGPVariable Then ctr = ctt.UnpackGPValue(ctr)
            ' Name of the field whose values shift the geometry when translation is on.
            eee = ctr.GetAsText

            p1 = cts.Element(8)
            ctr = p1.Value
            If TypeOf ctr Is IGPVariable Then ctr = ctt.UnpackGPValue(ctr)
            ' Case field text. The core receives it as given, including when it is empty.
            Dim eeg As String = ctr.GetAsText

            If 2 * RegistryNative.SecondIndexes(5) + RegistryNative.SecondIndexes(2) + RegistryNative.SecondIndexes(9) <> 10 Then
                Dim gdb As Boolean = GeoHelpers.ShowLicenseMessage(EmbeddedResources.GetString(214))
                Return
            End If

            Dim efq As String = String.Empty
            ' Runs before the core call each time.
            AppState.InitProgress()
            ' efq is filled by the core with error detail. A Nothing result means the output was
            ' not created.
            Dim eft As IFeatureClass = ctu.PointToPolygonZM(eef, eeb, ctf, ctoo, eee, eec, cti, eeg, efq, efk)
            If eft Is Nothing Then
                message.AddError(2, EmbeddedResources.GetString(90916) & efq) 'An error has occurred. Operation aborted. 
                Return
            End If
        Catch
            message.AddError(2, EmbeddedResources.GetString(91007) & Err.Description)
        End Try
    End Sub

End Class
End Namespace
