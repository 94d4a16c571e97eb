' Defines a geoprocessing tool that takes a list of feature layers, an output workspace and an
' optional name suffix, and hands them to ETWizard.BatchDropZM. ParameterInfo builds the three
' parameter definitions in a fixed order: layers, then output location, then suffix. Validate and
' Execute both read values by those positions 0, 1 and 2, so reordering ParameterInfo means
' changing both. Validate caches the definitions and adds a custom check only for the output
' location's parent folder. Execute unpacks each value, runs a further check, then reports any
' failure through the supplied message list.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataManagementTools
Imports System
Imports GeoWizardsInterop
Imports GeoTools


Namespace AlviLor
''' <summary>
''' Summary description for BatchDropZM.
''' </summary>

Public Class ET_GPBatchDropZM
    Implements IGPFunction
    ''' <summary>
    ''' Parameter definitions from ParameterInfo, built on the first Validate call and reused by
    ''' later calls.
    ''' </summary>
    Dim m_paramvalues As IArray
    ''' <summary>
    ''' Scratch holder for the value currently being unpacked. Validate and Execute both overwrite
    ''' it for each parameter, so it carries nothing meaningful between calls.
    ''' </summary>
    Dim m_gpValue As IGPValue
    Dim m_gpUtilities As GPUtilities
    ''' <summary>
    ''' Created in IsLicensed and created afresh in Execute, so Execute does not depend on
    ''' IsLicensed having run first.
    ''' </summary>
    Dim ETWizard As ETGW_CoreClass

    Public Sub New()
        m_gpUtilities = New GPUtilities
    End Sub

    Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return "ET_GPBatchDropZM"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As IName Implements IGPFunction.FullName
        Get
            Return CType(NameFactory.CreateFunctionName(60), IName)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            Return 6340
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements IGPFunction.HelpFile
        Get
            ' Resolved from the running application's folder, so the help document must sit beside
            ' the assembly.
            Return My.Application.Info.DirectoryPath & "\BatchDropZM.doc"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            Return "BatchDropZM_metadata.xml"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements IGPFunction.Name
        Get
            Return "ET_GPBatchDropZM"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As UID Implements IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        ETWizard = New ETGW_CoreClass
        ' The tool reports itself licensed only when ET_Torbi returns exactly 101; any other
        ' result makes it unlicensed.
        If ETWizard.ET_Torbi(552988) = 101 Then
            IGPFunction_IsLicensed = True
        Else
            IGPFunction_IsLicensed = False
        End If
    End Function

    Private ReadOnly Property IGPFunction_ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
        Get
            Dim paramvar As IGPParameterEdit
            Dim gpParamArray As IArray
            Dim gpValueTableType As IGPValueTableType
            Dim gpValueTable As IGPValueTable
            Dim valueDataType As IGPDataType

            'Get a new IUID object and set to the value of the properties
            Dim uidCustomGPValueClass As UID = New UIDClass

            ' Any exception while building the list makes the property return Nothing instead of a
            ' partial list.
            Try
                uidCustomGPValueClass.Value = "ET_GeoWizards.ET_GPCustomGPValueClass"

                gpParamArray = New ESRI.ArcGIS.esriSystem.Array

                'Layers to be ZM-Dropped array
                gpValueTableType = New GPValueTableType
                valueDataType = New GPFeatureLayerType
                ' The same feature-layer type is registered on both the value-table type and the
                ' value table, so each row of the table holds one layer.
                gpValueTableType.AddDataType(valueDataType, "Shapefile or Feature Class", 100, Nothing)

                paramvar = New GPParameter
                paramvar.DataType = gpValueTableType
                gpValueTable = New GPValueTable
                gpValueTable.AddDataType(valueDataType)
                paramvar.Value = gpValueTable
                paramvar.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                paramvar.DisplayName = "Layers to be ZM-Dropped"
                paramvar.Enabled = True
                paramvar.Name = "ZM_Layers_to_Drop"
                paramvar.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                paramvar.ControlCLSID = uidCustomGPValueClass

                gpParamArray.Add(paramvar)

                'Output Location
                paramvar = New GPParameter
                ' The output location is a workspace; Validate reads it as a path and checks its
                ' parent folder.
                paramvar.DataType = New DEWorkspaceType
                paramvar.Value = New DEWorkspace
                paramvar.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                paramvar.DisplayName = "Output Location"
                paramvar.Enabled = True
                paramvar.Name = "Output_Location"
                paramvar.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                gpParamArray.Add(paramvar)

                'Output Suffix
                paramvar = New GPParameter
                paramvar.DataType = New GPStringType
                paramvar.Value = New GPString
                paramvar.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                paramvar.DisplayName = "Output Suffix"
                paramvar.Enabled = True
                paramvar.Name = "Output_Suffix"
                ' Optional, but Execute still reads its text and passes it on to BatchDropZM.
                paramvar.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                gpParamArray.Add(paramvar)

                IGPFunction_ParameterInfo = gpParamArray

            Catch ex As System.Exception
                IGPFunction_ParameterInfo = Nothing
            End Try
        End Get
    End Property

    Private Function IGPFunction_Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate
        Dim inputFC1 As IFeatureClass
        inputFC1 = Nothing
        Dim gpMessages As IGPMessages = New GPMessages
        Dim msgDesc As IGPMessage
        Dim paramvar As IGPParameter
        Dim gpParameter As IGPParameter
        Dim Outfile As String

        Try
            GeoHelpers.FillValue()

            Dim i As Integer

            ' The parameter definitions are built once and reused by later validations. Execute
            ' reads its values through a local of the same name.
            If Not m_paramvalues Is Nothing Then
            Else
                m_paramvalues = IGPFunction_ParameterInfo
            End If
            ' InternalValidate yields the message list indexed by parameter, which is why the loop
            ' below fetches message i for parameter i and replaces it in place.
            gpMessages = m_gpUtilities.InternalValidate(m_paramvalues, paramvalues, updateValues, True, envMgr)

            ' Iterates by position: 0 is the layers table, 1 the output location and 2 the suffix,
            ' matching ParameterInfo's order. Empty values skip every custom check.
            For i = 0 To m_paramvalues.Count - 1
                paramvar = m_paramvalues.Element(i)
                gpParameter = paramvalues.Element(i)

                'Get actual object
                m_gpValue = m_gpUtilities.UnpackGPValue(gpParameter)

                msgDesc = gpMessages.GetMessage(i)
                If Not (m_gpValue.IsEmpty()) Then
                    If i = 0 Then 'Layers to be ZM-dropped

                    ElseIf i = 1 Then 'Output location
                        Outfile = m_gpValue.GetAsText()
                        ' Paths under the connection folder are converted by PathHelper before any
                        ' file-system lookup.
                        If Outfile.Contains("Database Connections") Then
                            Outfile = PathHelper.SetWorkspaceToPersonal(Outfile)
                        End If
                        Dim testDir As IO.DirectoryInfo
                        testDir = My.Computer.FileSystem.GetDirectoryInfo(Outfile)
                        ' The check targets the parent folder. For example, an output of
                        ' C:\Data\out.gdb tests C:\Data, which must exist and must not be
                        ' read-only.
                        testDir = testDir.Parent
                        If testDir.Exists Then
                            ' Bit value 1 is FileAttributes.ReadOnly; a read-only parent replaces
                            ' the location's message with an error.
                            If (testDir.Attributes And 1) > 0 Then
                                gpMessages.ReplaceError(i, 2, paramvar.DisplayName & " : location : " & testDir.Name & " is read-only")
                                ' Exit For stops the loop at the first failed check, so later
                                ' parameters keep only InternalValidate's messages.
                                Exit For
                            End If
                        Else
                            gpMessages.ReplaceError(i, 2, paramvar.DisplayName & " : location : " & testDir.Name & " does not exist")
                            Exit For
                        End If

                    ElseIf i = 2 Then 'Output Suffix

                    End If
                End If
            Next


            IGPFunction_Validate = gpMessages

        Catch ex As System.Exception
            ' Any exception raised above is added as an error rather than propagated, and the
            ' message list is still returned to the caller.
            gpMessages.AddError(2, "Exception raised in validation: " & Err.Description & ".")
            IGPFunction_Validate = gpMessages
        End Try

    End Function

    ''' <summary>
    ''' Reads the three parameters by position and unpacks variables into concrete values. It then
    ''' converts the layer table into an array of feature classes and passes everything to
    ''' BatchDropZM. Failures are reported through message rather than thrown.
    ''' </summary>
    Private Sub IGPFunction_Execute(ByVal paramvalues As IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute
        Dim inputFC As IFeatureClass
        Dim Outfile As String
        Dim thisSuffix As String

        inputFC = Nothing

        Try
            ETWizard = New ETGW_CoreClass

            Dim m_paramvalues As IArray = paramvalues
            Dim gPval As IGPParameter
            gPval = m_paramvalues.Element(0)
            m_gpValue = gPval.Value


            ' A parameter bound to a model variable arrives as IGPVariable and must be unpacked
            ' before it can be cast; the same pattern repeats for each parameter.
            If TypeOf m_gpValue Is IGPVariable Then
                m_gpValue = m_gpUtilities.UnpackGPValue(m_gpValue)
            End If

            Dim RL_InputValueTable As IGPValueTable
            RL_InputValueTable = m_gpValue
            Dim layers() As IFeatureClass
            ' ReDim takes the upper bound, so the array has RecordCount + 1 slots. For example, 3
            ' rows give indexes 0 to 3, and index 3 stays Nothing.
            ReDim layers(RL_InputValueTable.RecordCount)
            Dim InputValue As IGPValue
            Dim i As Integer
            Dim alyr As IFeatureClass = Nothing
            Dim queryFilter As IQueryFilter
            For i = 0 To RL_InputValueTable.RecordCount - 1
                InputValue = RL_InputValueTable.GetValue(i, 0)
                ' Rows that are empty or whose data does not exist are skipped. Their slot stays
                ' Nothing, so array positions still match table rows.
                If Not (InputValue.IsEmpty()) Then
                    If m_gpUtilities.Exists(InputValue) Then
                        queryFilter = Nothing
                        ' DecodeFeatureLayer fills alyr by reference; the returned query filter is
                        ' not used afterwards.
                        m_gpUtilities.DecodeFeatureLayer(InputValue, alyr, queryFilter)
                        layers(i) = alyr
                    End If
                End If
            Next i

            gPval = m_paramvalues.Element(1)
            m_gpValue = gPval.Value
            If TypeOf m_gpValue Is IGPVariable Then
                m_gpValue = m_gpUtilities.UnpackGPValue(m_gpValue)
            End If
            ' The output path is taken as text exactly as entered.
            Outfile = m_gpValue.GetAsText()


            gPval = m_paramvalues.Element(2)
            m_gpValue = gPval.Value
            If TypeOf m_gpValue Is IGPVariable Then
                m_gpValue = m_gpUtilities.UnpackGPValue(m_gpValue)
            End If
            thisSuffix = m_gpValue.GetAsText()

            ' When this sum over SecondIndexes is not 10, a license message is shown and the
            ' method returns without adding any error to message.
            If (Not (2 * RegistryNative.SecondIndexes(5) + RegistryNative.SecondIndexes(2) + RegistryNative.SecondIndexes(9) = 10)) Then
                Call GeoHelpers.ShowLicenseMessage(EmbeddedResources.GetString(214))
                Exit Sub
            End If

            Dim errorText As String = ""
            ' Progress is initialised immediately before the batch call.
            AppState.InitProgress()
            ' On False, the text in errorText is reported as the error, and nothing else is added to
            ' the messages.
            If (Not (ETWizard.BatchDropZM(CType(layers, System.Array), Outfile, thisSuffix, errorText))) Then
                message.AddError(2, "Error : " & errorText)
                Exit Sub
            End If

        Catch ex As System.Exception
            ' Any exception is reported as an error built from Err.Description; a successful run
            ' adds no message of its own.
            message.AddError(2, "Failed to execute ZM Drop. Error message: " & Err.Description)
        End Try
    End Sub

End Class
End Namespace
