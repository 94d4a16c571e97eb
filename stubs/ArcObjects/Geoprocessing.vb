' Stand-in for ESRI ArcObjects (ESRI.ArcGIS.Geoprocessing): the types and members that the add-in calls, not ArcObjects itself.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.Geoprocessing

    Public Enum esriGPParameterDirection
        esriGPParameterDirectionInput = 0
        esriGPParameterDirectionOutput = 1
    End Enum

    Public Enum esriGPParameterType
        esriGPParameterTypeRequired = 0
        esriGPParameterTypeOptional = 1
        esriGPParameterTypeDerived = 2
    End Enum

    Public Interface IGPEnvironmentManager
    End Interface

    Public Interface IGeoProcessorSettings
        Property OverwriteOutput As Boolean
    End Interface

    Public Interface IGPParameter
        ReadOnly Property Name As String
        ReadOnly Property DisplayName As String
        ReadOnly Property Value As ESRI.ArcGIS.Geodatabase.IGPValue
        ReadOnly Property DataType As ESRI.ArcGIS.Geodatabase.IGPDataType
        ReadOnly Property Direction As esriGPParameterDirection
        ReadOnly Property ParameterType As esriGPParameterType
        ReadOnly Property Domain As ESRI.ArcGIS.Geodatabase.IGPDomain
        ReadOnly Property Enabled As Boolean
        ReadOnly Property Altered As Boolean
        ReadOnly Property HasBeenValidated As Boolean
        ReadOnly Property ControlCLSID As ESRI.ArcGIS.esriSystem.UID
        ReadOnly Property Category As String
    End Interface

    Public Interface IGPParameterEdit
        WriteOnly Property DataType As ESRI.ArcGIS.Geodatabase.IGPDataType
        WriteOnly Property Value As ESRI.ArcGIS.Geodatabase.IGPValue
        WriteOnly Property Direction As esriGPParameterDirection
        WriteOnly Property DisplayName As String
        WriteOnly Property Enabled As Boolean
        WriteOnly Property Name As String
        WriteOnly Property ParameterType As esriGPParameterType
        WriteOnly Property Domain As ESRI.ArcGIS.Geodatabase.IGPDomain
        WriteOnly Property ControlCLSID As ESRI.ArcGIS.esriSystem.UID
        WriteOnly Property Altered As Boolean
        WriteOnly Property HasBeenValidated As Boolean
        WriteOnly Property Category As String
        Sub AddDependency(dependency As String)
    End Interface

    Public Interface IGPFunction
        ReadOnly Property Name As String
        ReadOnly Property DisplayName As String
        ReadOnly Property FullName As ESRI.ArcGIS.esriSystem.IName
        ReadOnly Property HelpContext As Integer
        ReadOnly Property HelpFile As String
        ReadOnly Property MetadataFile As String
        ReadOnly Property DialogCLSID As ESRI.ArcGIS.esriSystem.UID
        ReadOnly Property ParameterInfo As ESRI.ArcGIS.esriSystem.IArray
        Function GetRenderer(pParam As IGPParameter) As Object
        Function IsLicensed() As Boolean
        Function Validate(paramvalues As ESRI.ArcGIS.esriSystem.IArray, updateValues As Boolean, envMgr As IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages
        Sub Execute(paramvalues As ESRI.ArcGIS.esriSystem.IArray, trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, envMgr As IGPEnvironmentManager, message As ESRI.ArcGIS.Geodatabase.IGPMessages)
    End Interface

    Public Interface IGPUtilities
        Function InternalValidate(paramInfo As ESRI.ArcGIS.esriSystem.IArray, paramvalues As ESRI.ArcGIS.esriSystem.IArray, updateValues As Boolean, validateDataTypes As Boolean, envMgr As IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages
        Function UnpackGPValue(pValue As Object) As ESRI.ArcGIS.Geodatabase.IGPValue
        Sub PackGPValue(pValue As ESRI.ArcGIS.Geodatabase.IGPValue, pParam As IGPParameter)
        Function Exists(pValue As ESRI.ArcGIS.Geodatabase.IGPValue) As Boolean
        Sub Delete(pValue As ESRI.ArcGIS.Geodatabase.IGPValue)
        Sub DecodeFeatureLayer(pValue As ESRI.ArcGIS.Geodatabase.IGPValue, ByRef featureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass, ByRef QueryFilter As ESRI.ArcGIS.Geodatabase.IQueryFilter)
        Function DecodeDETable(pValue As ESRI.ArcGIS.Geodatabase.IGPValue) As ESRI.ArcGIS.Geodatabase.IDETable
        Function MakeDataElementFromNameObject(pName As ESRI.ArcGIS.esriSystem.IName) As ESRI.ArcGIS.Geodatabase.IDataElement
    End Interface

    Public Interface IDEUtilities
        WriteOnly Property RefreshCatalogParent As Boolean
        Function MakeDataElement(catalogPath As String, pBrowseOptions As ESRI.ArcGIS.Geodatabase.IDEBrowseOptions, pType As ESRI.ArcGIS.Geodatabase.IGPDataType) As ESRI.ArcGIS.Geodatabase.IDataElement
        Sub RefreshCatalog(pElement As ESRI.ArcGIS.Geodatabase.IDataElement)
    End Interface

    Public Interface IGPValueTableType
        Sub AddDataType(DataType As ESRI.ArcGIS.Geodatabase.IGPDataType, Name As String, Width As Integer, Domain As ESRI.ArcGIS.Geodatabase.IGPDomain)
    End Interface

    Public Interface IGPValueTable
        Sub AddDataType(DataType As ESRI.ArcGIS.Geodatabase.IGPDataType)
        ReadOnly Property RecordCount As Integer
        Function GetValue(row As Integer, col As Integer) As ESRI.ArcGIS.Geodatabase.IGPValue
    End Interface

    Public Interface IGPFeatureClassDomain
        Sub AddType(shapeType As ESRI.ArcGIS.Geometry.esriGeometryType)
    End Interface

    Public Interface IGPFieldDomain
        Sub AddType(FieldType As ESRI.ArcGIS.Geodatabase.esriFieldType)
    End Interface

    Public Interface IGPCodedValueDomain
        Sub AddStringCode(Value As String, Name As String)
    End Interface

    Public Interface IGPBoolean
        ReadOnly Property Value As Boolean
    End Interface

    Public Interface IGPSpatialReference
        ReadOnly Property SpatialReference As ESRI.ArcGIS.Geometry.ISpatialReference
    End Interface

    ''' <summary>The environment of a tool run: here only the overwrite setting.</summary>
    Public Class GPEnvironmentManager
        Implements IGPEnvironmentManager, IGeoProcessorSettings

        Public Property OverwriteOutput As Boolean Implements IGeoProcessorSettings.OverwriteOutput

    End Class

    Public Class GPEnvironmentManagerClass
        Inherits GPEnvironmentManager
    End Class

    ''' <summary>A variable (as in a model) wrapping a value; as a value it answers for the wrapped one.</summary>
    Public Class GPVariable
        Implements IGPVariable, IGPValue

        Public Property Value As IGPValue Implements IGPVariable.Value

        Public Function IsEmpty() As Boolean Implements IGPValue.IsEmpty
            Return Value Is Nothing OrElse Value.IsEmpty()
        End Function

        Public Function GetAsText() As String Implements IGPValue.GetAsText
            Return If(Value Is Nothing, "", Value.GetAsText())
        End Function

        Public Function SetAsText(text As String) As IGPMessage Implements IGPValue.SetAsText
            Return Value.SetAsText(text)
        End Function

        Public Sub Empty() Implements IGPValue.Empty
            Value.Empty()
        End Sub

    End Class

    Public Class GPVariableClass
        Inherits GPVariable
    End Class

    ''' <summary>Serves the tools' validation and reads their values: feature layers are shapefile paths.</summary>
    Partial Public Class GPUtilities
        Implements Global.ESRI.ArcGIS.Geoprocessing.IGPUtilities

        ''' <summary>
        ''' One message per parameter, aligned with paramInfo: an error when a required value is empty, an
        ''' input feature layer does not exist, a value breaks its domain, or an output exists while
        ''' OverwriteOutput is off; otherwise an empty informative message.
        ''' </summary>
        Public Function InternalValidate(paramInfo As ESRI.ArcGIS.esriSystem.IArray, paramvalues As ESRI.ArcGIS.esriSystem.IArray, updateValues As Boolean, validateDataTypes As Boolean, envMgr As IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements Global.ESRI.ArcGIS.Geoprocessing.IGPUtilities.InternalValidate
            ' updateValues and validateDataTypes are never read in this stub, so values are not
            ' updated and data types are not checked here; in ArcObjects these arguments ask for
            ' both.
            Dim messages As New GPMessages
            Dim settings = TryCast(envMgr, IGeoProcessorSettings)
            For i = 0 To paramInfo.Count - 1
                Dim definition As IGPParameter = paramInfo.Element(i)
                Dim parameter As IGPParameter = paramvalues.Element(i)
                Dim value = UnpackGPValue(parameter)
                messages.AddMessage("")
                If value Is Nothing OrElse value.IsEmpty() Then
                    If definition.ParameterType = esriGPParameterType.esriGPParameterTypeRequired Then
                        messages.ReplaceError(i, 735, definition.DisplayName & ": Value is required")
                    End If
                ElseIf definition.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput Then
                    If Exists(value) AndAlso Not (settings IsNot Nothing AndAlso settings.OverwriteOutput) Then
                        messages.ReplaceError(i, 725, definition.DisplayName & ": Dataset " & value.GetAsText() & " already exists")
                    End If
                Else
                    ValidateInput(i, definition, value, paramInfo, paramvalues, messages)
                End If
                Dim validated = TryCast(parameter, GPParameter)
                If validated IsNot Nothing Then validated.HasBeenValidated = True
            Next
            Return messages
        End Function

        ''' <summary>Replaces message i with an error when an input value is missing on disk or breaks its domain.</summary>
        Private Sub ValidateInput(i As Integer, definition As IGPParameter, value As IGPValue, paramInfo As IArray, paramvalues As IArray, messages As IGPMessages)
            Dim text = value.GetAsText()
            Dim layers As New List(Of IGPValue)
            If TypeOf value Is GPFeatureLayer Then layers.Add(value)
            Dim table = TryCast(value, GPValueTable)
            If table IsNot Nothing Then
                For row = 0 To table.RecordCount - 1
                    Dim cell = table.GetValue(row, 0)
                    If TypeOf cell Is GPFeatureLayer AndAlso Not cell.IsEmpty() Then layers.Add(cell)
                Next
            End If
            For Each layer In layers
                If Not Exists(layer) Then
                    messages.ReplaceError(i, 732, definition.DisplayName & ": Dataset " & layer.GetAsText() & " does not exist or is not supported")
                    Return
                End If
            Next

            Dim shapeDomain = TryCast(definition.Domain, GPFeatureClassDomain)
            If shapeDomain IsNot Nothing Then
                Dim featureClass = OpenFeatureClass(text)
                If featureClass IsNot Nothing AndAlso Not shapeDomain.ShapeTypes.Contains(featureClass.ShapeType) Then
                    messages.ReplaceError(i, 366, definition.DisplayName & ": Invalid geometry type")
                End If
            End If

            Dim codes = TryCast(definition.Domain, GPCodedValueDomain)
            If codes IsNot Nothing AndAlso Not codes.Codes.Contains(text) Then
                messages.ReplaceError(i, 800, definition.DisplayName & ": The value is not a member of " & String.Join(" | ", codes.Codes))
            End If

            ' A field value is checked in the feature class of the parameter it depends on.
            Dim fieldDomain = TryCast(definition.Domain, GPFieldDomain)
            Dim owner = TryCast(definition, GPParameter)
            If fieldDomain IsNot Nothing AndAlso owner IsNot Nothing AndAlso owner.Dependencies.Count > 0 Then
                For j = 0 To paramInfo.Count - 1
                    If CType(paramInfo.Element(j), IGPParameter).Name = owner.Dependencies(0) Then
                        Dim featureClass = OpenFeatureClass(UnpackGPValue(paramvalues.Element(j)).GetAsText())
                        If featureClass Is Nothing Then Exit For
                        Dim index = featureClass.FindField(text)
                        If index = -1 Then
                            messages.ReplaceError(i, 728, definition.DisplayName & ": Field " & text & " does not exist within table")
                        ElseIf Not fieldDomain.FieldTypes.Contains(featureClass.Fields.Field(index).Type) Then
                            messages.ReplaceError(i, 338, definition.DisplayName & ": Field " & text & " is not of a supported type")
                        End If
                        Exit For
                    End If
                Next
            End If
        End Sub

        ''' <summary>A parameter gives its value, a variable its wrapped value, a value itself.</summary>
        Public Function UnpackGPValue(pValue As Object) As ESRI.ArcGIS.Geodatabase.IGPValue Implements Global.ESRI.ArcGIS.Geoprocessing.IGPUtilities.UnpackGPValue
            If TypeOf pValue Is IGPParameter Then pValue = CType(pValue, IGPParameter).Value
            If TypeOf pValue Is IGPVariable Then pValue = CType(pValue, IGPVariable).Value
            Return CType(pValue, IGPValue)
        End Function

        ''' <summary>Makes the value the parameter's value (the wrapped value when the parameter holds a variable).</summary>
        Public Sub PackGPValue(pValue As ESRI.ArcGIS.Geodatabase.IGPValue, pParam As IGPParameter) Implements Global.ESRI.ArcGIS.Geoprocessing.IGPUtilities.PackGPValue
            Dim variable = TryCast(pParam.Value, IGPVariable)
            If variable IsNot Nothing Then
                variable.Value = pValue
            Else
                CType(pParam, IGPParameterEdit).Value = pValue
            End If
        End Sub

        ''' <summary>Whether the shapefile (with or without ".shp") or folder named by the value's text exists.</summary>
        Public Function Exists(pValue As ESRI.ArcGIS.Geodatabase.IGPValue) As Boolean Implements Global.ESRI.ArcGIS.Geoprocessing.IGPUtilities.Exists
            Dim text = pValue.GetAsText()
            If text = "" Then Return False
            Return IO.File.Exists(text) OrElse IO.File.Exists(text & ".shp") OrElse IO.Directory.Exists(text)
        End Function

        ''' <summary>Deletes the shapefile named by the value's text.</summary>
        Public Sub Delete(pValue As ESRI.ArcGIS.Geodatabase.IGPValue) Implements Global.ESRI.ArcGIS.Geoprocessing.IGPUtilities.Delete
            Dim featureClass = OpenFeatureClass(pValue.GetAsText())
            If featureClass IsNot Nothing Then CType(featureClass, IDataset).Delete()
        End Sub

        ''' <summary>Opens the shapefile named by the value's text (Nothing when it cannot be opened); no query filter.</summary>
        Public Sub DecodeFeatureLayer(pValue As ESRI.ArcGIS.Geodatabase.IGPValue, ByRef featureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass, ByRef QueryFilter As ESRI.ArcGIS.Geodatabase.IQueryFilter) Implements Global.ESRI.ArcGIS.Geoprocessing.IGPUtilities.DecodeFeatureLayer
            featureClass = OpenFeatureClass(pValue.GetAsText())
            QueryFilter = Nothing
        End Sub

        ''' <summary>A DEFeatureClass describing the shapefile named by the value's text (Nothing when it cannot be opened).</summary>
        Public Function DecodeDETable(pValue As ESRI.ArcGIS.Geodatabase.IGPValue) As ESRI.ArcGIS.Geodatabase.IDETable Implements Global.ESRI.ArcGIS.Geoprocessing.IGPUtilities.DecodeDETable
            Dim featureClass = OpenFeatureClass(pValue.GetAsText())
            If featureClass Is Nothing Then Return Nothing
            Dim shapeField = featureClass.Fields.Field(featureClass.FindField(featureClass.ShapeFieldName))
            Return New DEFeatureClass With {
                .CatalogPath = pValue.GetAsText(),
                .Fields = CType(CType(featureClass.Fields, IClone).Clone(), IFields),
                .ShapeType = featureClass.ShapeType,
                .ShapeFieldName = featureClass.ShapeFieldName,
                .HasZ = shapeField.GeometryDef.HasZ,
                .HasM = shapeField.GeometryDef.HasM}
        End Function

        ''' <summary>The data element for a name: a name that is a data element already is returned as it is.</summary>
        Public Function MakeDataElementFromNameObject(pName As ESRI.ArcGIS.esriSystem.IName) As ESRI.ArcGIS.Geodatabase.IDataElement Implements Global.ESRI.ArcGIS.Geoprocessing.IGPUtilities.MakeDataElementFromNameObject
            ' This stub only casts, so a name object that is not already a data element throws
            ' InvalidCastException. ArcObjects instead builds a new data element from the dataset
            ' the name points to.
            Return CType(pName, IDataElement)
        End Function

        ''' <summary>The shapefile at a path (with or without ".shp"), or Nothing when it cannot be opened.</summary>
        Private Shared Function OpenFeatureClass(path As String) As IFeatureClass
            Try
                path = IO.Path.GetFullPath(path)
                Dim factory As IWorkspaceFactory = New ESRI.ArcGIS.DataSourcesFile.ShapefileWorkspaceFactory
                Dim workspace As IFeatureWorkspace = factory.OpenFromFile(IO.Path.GetDirectoryName(path), 0)
                Return workspace.OpenFeatureClass(IO.Path.GetFileName(path))
            Catch
                Return Nothing
            End Try
        End Function

    End Class

    Public Class GPUtilitiesClass
        Inherits GPUtilities
    End Class

    ''' <summary>Makes data elements for catalog paths; there is no catalog to refresh.</summary>
    Partial Public Class DEUtilities
        Implements Global.ESRI.ArcGIS.Geoprocessing.IDEUtilities

        Public WriteOnly Property RefreshCatalogParent As Boolean Implements Global.ESRI.ArcGIS.Geoprocessing.IDEUtilities.RefreshCatalogParent
            Set(value As Boolean)
            End Set
        End Property

        ''' <summary>A DEWorkspace for the workspace type, else a DEFeatureClass, with the catalog path.</summary>
        Public Function MakeDataElement(catalogPath As String, pBrowseOptions As ESRI.ArcGIS.Geodatabase.IDEBrowseOptions, pType As ESRI.ArcGIS.Geodatabase.IGPDataType) As ESRI.ArcGIS.Geodatabase.IDataElement Implements Global.ESRI.ArcGIS.Geoprocessing.IDEUtilities.MakeDataElement
            ' pBrowseOptions is ignored and nothing at the path is opened, so the element holds
            ' only its catalog path. ArcObjects reads the dataset at the path to fill the
            ' element's properties as the browse options ask.
            If TypeOf pType Is DEWorkspaceType Then Return New DEWorkspace With {.CatalogPath = catalogPath}
            Return New DEFeatureClass With {.CatalogPath = catalogPath}
        End Function

        Public Sub RefreshCatalog(pElement As ESRI.ArcGIS.Geodatabase.IDataElement) Implements Global.ESRI.ArcGIS.Geoprocessing.IDEUtilities.RefreshCatalog
        End Sub

    End Class

    Public Class DEUtilitiesClass
        Inherits DEUtilities
    End Class

    ''' <summary>A tool parameter: its definition and its value.</summary>
    Partial Public Class GPParameter
        Implements Global.ESRI.ArcGIS.Geoprocessing.IGPParameterEdit, Global.ESRI.ArcGIS.Geoprocessing.IGPParameter

        Public Property Name As String = "" Implements IGPParameter.Name, IGPParameterEdit.Name
        Public Property DisplayName As String = "" Implements IGPParameter.DisplayName, IGPParameterEdit.DisplayName
        Public Property Value As IGPValue Implements IGPParameter.Value, IGPParameterEdit.Value
        Public Property DataType As IGPDataType Implements IGPParameter.DataType, IGPParameterEdit.DataType
        Public Property Direction As esriGPParameterDirection Implements IGPParameter.Direction, IGPParameterEdit.Direction
        Public Property ParameterType As esriGPParameterType Implements IGPParameter.ParameterType, IGPParameterEdit.ParameterType
        Public Property Domain As IGPDomain Implements IGPParameter.Domain, IGPParameterEdit.Domain
        Public Property Enabled As Boolean Implements IGPParameter.Enabled, IGPParameterEdit.Enabled
        Public Property Altered As Boolean Implements IGPParameter.Altered, IGPParameterEdit.Altered
        Public Property HasBeenValidated As Boolean Implements IGPParameter.HasBeenValidated, IGPParameterEdit.HasBeenValidated
        Public Property ControlCLSID As UID Implements IGPParameter.ControlCLSID, IGPParameterEdit.ControlCLSID
        Public Property Category As String = "" Implements IGPParameter.Category, IGPParameterEdit.Category

        ''' <summary>Names of the parameters this one depends on.</summary>
        Friend ReadOnly Dependencies As New List(Of String)

        Public Sub AddDependency(dependency As String) Implements Global.ESRI.ArcGIS.Geoprocessing.IGPParameterEdit.AddDependency
            Dependencies.Add(If(dependency, ""))
        End Sub

    End Class

    Public Class GPParameterClass
        Inherits GPParameter
    End Class

    Partial Public Class GPValueTableType
        Implements Global.ESRI.ArcGIS.Geoprocessing.IGPValueTableType, Global.ESRI.ArcGIS.Geodatabase.IGPDataType

        ''' <summary>
        ''' The body is empty, so the column's type, name, width and domain are all dropped, whereas
        ''' ArcObjects adds them as a column of the value table type.
        ''' </summary>
        Public Sub AddDataType(DataType As ESRI.ArcGIS.Geodatabase.IGPDataType, Name As String, Width As Integer, Domain As ESRI.ArcGIS.Geodatabase.IGPDomain) Implements Global.ESRI.ArcGIS.Geoprocessing.IGPValueTableType.AddDataType
        End Sub

    End Class

    Public Class GPValueTableTypeClass
        Inherits GPValueTableType
    End Class

    ''' <summary>A table of values as text: rows joined by ";", columns by " " (a single column takes the whole row).</summary>
    Partial Public Class GPValueTable
        Inherits GPTextValue
        Implements Global.ESRI.ArcGIS.Geoprocessing.IGPValueTable

        Private ReadOnly columnTypes As New List(Of IGPDataType)

        Public Sub AddDataType(DataType As ESRI.ArcGIS.Geodatabase.IGPDataType) Implements Global.ESRI.ArcGIS.Geoprocessing.IGPValueTable.AddDataType
            columnTypes.Add(DataType)
        End Sub

        Public ReadOnly Property RecordCount As Integer Implements Global.ESRI.ArcGIS.Geoprocessing.IGPValueTable.RecordCount
            Get
                Return Rows().Length
            End Get
        End Property

        ''' <summary>The cell as a value of its column's type (a feature layer for GPFeatureLayerType, else a string).</summary>
        Public Function GetValue(row As Integer, col As Integer) As ESRI.ArcGIS.Geodatabase.IGPValue Implements Global.ESRI.ArcGIS.Geoprocessing.IGPValueTable.GetValue
            Dim cell = Rows()(row)
            If columnTypes.Count > 1 Then cell = cell.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)(col)
            Dim value As IGPValue = If(col < columnTypes.Count AndAlso TypeOf columnTypes(col) Is GPFeatureLayerType, New GPFeatureLayer, New GPString)
            value.SetAsText(cell.Trim().Trim("'"c))
            Return value
        End Function

        Private Function Rows() As String()
            Return valueText.Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
        End Function

    End Class

    Public Class GPValueTableClass
        Inherits GPValueTable
    End Class

    Partial Public Class GPFeatureLayerType
        Implements Global.ESRI.ArcGIS.Geodatabase.IGPDataType

    End Class

    Public Class GPFeatureLayerTypeClass
        Inherits GPFeatureLayerType
    End Class

    ''' <summary>A feature layer given by the path of its shapefile.</summary>
    Partial Public Class GPFeatureLayer
        Inherits GPTextValue

    End Class

    Public Class GPFeatureLayerClass
        Inherits GPFeatureLayer
    End Class

    ''' <summary>Feature classes whose shape type is one of the added types.</summary>
    Partial Public Class GPFeatureClassDomain
        Implements Global.ESRI.ArcGIS.Geoprocessing.IGPFeatureClassDomain, Global.ESRI.ArcGIS.Geodatabase.IGPDomain

        Friend ReadOnly ShapeTypes As New List(Of esriGeometryType)

        Public Sub AddType(shapeType As ESRI.ArcGIS.Geometry.esriGeometryType) Implements Global.ESRI.ArcGIS.Geoprocessing.IGPFeatureClassDomain.AddType
            ShapeTypes.Add(shapeType)
        End Sub

    End Class

    Public Class GPFeatureClassDomainClass
        Inherits GPFeatureClassDomain
    End Class

    ''' <summary>Fields whose type is one of the added types.</summary>
    Partial Public Class GPFieldDomain
        Implements Global.ESRI.ArcGIS.Geoprocessing.IGPFieldDomain, Global.ESRI.ArcGIS.Geodatabase.IGPDomain

        Friend ReadOnly FieldTypes As New List(Of esriFieldType)

        Public Sub AddType(FieldType As ESRI.ArcGIS.Geodatabase.esriFieldType) Implements Global.ESRI.ArcGIS.Geoprocessing.IGPFieldDomain.AddType
            FieldTypes.Add(FieldType)
        End Sub

    End Class

    Public Class GPFieldDomainClass
        Inherits GPFieldDomain
    End Class

    ''' <summary>Texts that are one of the added codes.</summary>
    Partial Public Class GPCodedValueDomain
        Implements Global.ESRI.ArcGIS.Geoprocessing.IGPCodedValueDomain, Global.ESRI.ArcGIS.Geodatabase.IGPDomain

        Friend ReadOnly Codes As New List(Of String)

        Public Sub AddStringCode(Value As String, Name As String) Implements Global.ESRI.ArcGIS.Geoprocessing.IGPCodedValueDomain.AddStringCode
            ' Name is ignored and only the code is kept, so the validation error lists bare codes;
            ' ArcObjects stores each code together with its name.
            Codes.Add(Value)
        End Sub

    End Class

    Public Class GPCodedValueDomainClass
        Inherits GPCodedValueDomain
    End Class

    Partial Public Class GPStringType
        Implements Global.ESRI.ArcGIS.Geodatabase.IGPDataType

    End Class

    Public Class GPStringTypeClass
        Inherits GPStringType
    End Class

    Partial Public Class GPString
        Inherits GPTextValue

    End Class

    Public Class GPStringClass
        Inherits GPString
    End Class

    Partial Public Class GPDoubleType
        Implements Global.ESRI.ArcGIS.Geodatabase.IGPDataType

    End Class

    Public Class GPDoubleTypeClass
        Inherits GPDoubleType
    End Class

    ''' <summary>A number, kept as invariant-culture text.</summary>
    Partial Public Class GPDouble
        Inherits GPTextValue

        Public Overrides Function SetAsText(text As String) As IGPMessage
            Dim number As Double
            If text = "" Then Return MyBase.SetAsText("")
            If Not Double.TryParse(text, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, number) Then
                Return New GPMessage With {.Type = esriGPMessageType.esriGPMessageTypeError, .ErrorCode = 800, .Description = text & " is not a number"}
            End If
            Return MyBase.SetAsText(number.ToString("R", Globalization.CultureInfo.InvariantCulture))
        End Function

    End Class

    Public Class GPDoubleClass
        Inherits GPDouble
    End Class

    Partial Public Class GPBooleanType
        Implements Global.ESRI.ArcGIS.Geodatabase.IGPDataType

    End Class

    Public Class GPBooleanTypeClass
        Inherits GPBooleanType
    End Class

    ''' <summary>A flag, kept as "true" or "false".</summary>
    Partial Public Class GPBoolean
        Inherits GPTextValue
        Implements Global.ESRI.ArcGIS.Geoprocessing.IGPBoolean

        Public ReadOnly Property Value As Boolean Implements Global.ESRI.ArcGIS.Geoprocessing.IGPBoolean.Value
            Get
                Return valueText = "true"
            End Get
        End Property

        Public Overrides Function SetAsText(text As String) As IGPMessage
            Dim flag = If(text, "").ToLowerInvariant()
            If flag <> "" AndAlso flag <> "true" AndAlso flag <> "false" Then
                Return New GPMessage With {.Type = esriGPMessageType.esriGPMessageTypeError, .ErrorCode = 800, .Description = text & " is not true or false"}
            End If
            Return MyBase.SetAsText(flag)
        End Function

    End Class

    Public Class GPBooleanClass
        Inherits GPBoolean
    End Class

    Partial Public Class GPSpatialReferenceType
        Implements Global.ESRI.ArcGIS.Geodatabase.IGPDataType

    End Class

    Public Class GPSpatialReferenceTypeClass
        Inherits GPSpatialReferenceType
    End Class

    ''' <summary>A spatial reference given as the path of a .prj file or as WKT.</summary>
    Partial Public Class GPSpatialReference
        Inherits GPTextValue
        Implements Global.ESRI.ArcGIS.Geoprocessing.IGPSpatialReference

        Public ReadOnly Property SpatialReference As ESRI.ArcGIS.Geometry.ISpatialReference Implements Global.ESRI.ArcGIS.Geoprocessing.IGPSpatialReference.SpatialReference
            Get
                Dim wkt = valueText
                If IO.File.Exists(wkt) Then wkt = IO.File.ReadAllText(wkt)
                Return NtsBridge.SpatialReferenceFromWkt(wkt)
            End Get
        End Property

    End Class

    Public Class GPSpatialReferenceClass
        Inherits GPSpatialReference
    End Class

End Namespace
