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
        ReadOnly Property OverwriteOutput As Boolean
    End Interface

    Public Interface IGPParameter
        ReadOnly Property Value As ESRI.ArcGIS.Geodatabase.IGPValue
        ReadOnly Property DisplayName As String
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

    Partial Public Class GPUtilities
        Implements Global.ESRI.ArcGIS.Geoprocessing.IGPUtilities

        Public Function InternalValidate(paramInfo As ESRI.ArcGIS.esriSystem.IArray, paramvalues As ESRI.ArcGIS.esriSystem.IArray, updateValues As Boolean, validateDataTypes As Boolean, envMgr As IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements Global.ESRI.ArcGIS.Geoprocessing.IGPUtilities.InternalValidate
            Throw New NotImplementedException()
        End Function

        Public Function UnpackGPValue(pValue As Object) As ESRI.ArcGIS.Geodatabase.IGPValue Implements Global.ESRI.ArcGIS.Geoprocessing.IGPUtilities.UnpackGPValue
            Throw New NotImplementedException()
        End Function

        Public Sub PackGPValue(pValue As ESRI.ArcGIS.Geodatabase.IGPValue, pParam As IGPParameter) Implements Global.ESRI.ArcGIS.Geoprocessing.IGPUtilities.PackGPValue
            Throw New NotImplementedException()
        End Sub

        Public Function Exists(pValue As ESRI.ArcGIS.Geodatabase.IGPValue) As Boolean Implements Global.ESRI.ArcGIS.Geoprocessing.IGPUtilities.Exists
            Throw New NotImplementedException()
        End Function

        Public Sub Delete(pValue As ESRI.ArcGIS.Geodatabase.IGPValue) Implements Global.ESRI.ArcGIS.Geoprocessing.IGPUtilities.Delete
            Throw New NotImplementedException()
        End Sub

        Public Sub DecodeFeatureLayer(pValue As ESRI.ArcGIS.Geodatabase.IGPValue, ByRef featureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass, ByRef QueryFilter As ESRI.ArcGIS.Geodatabase.IQueryFilter) Implements Global.ESRI.ArcGIS.Geoprocessing.IGPUtilities.DecodeFeatureLayer
            Throw New NotImplementedException()
        End Sub

        Public Function DecodeDETable(pValue As ESRI.ArcGIS.Geodatabase.IGPValue) As ESRI.ArcGIS.Geodatabase.IDETable Implements Global.ESRI.ArcGIS.Geoprocessing.IGPUtilities.DecodeDETable
            Throw New NotImplementedException()
        End Function

        Public Function MakeDataElementFromNameObject(pName As ESRI.ArcGIS.esriSystem.IName) As ESRI.ArcGIS.Geodatabase.IDataElement Implements Global.ESRI.ArcGIS.Geoprocessing.IGPUtilities.MakeDataElementFromNameObject
            Throw New NotImplementedException()
        End Function

    End Class

    Public Class GPUtilitiesClass
        Inherits GPUtilities
    End Class

    Partial Public Class DEUtilities
        Implements Global.ESRI.ArcGIS.Geoprocessing.IDEUtilities

        Public WriteOnly Property RefreshCatalogParent As Boolean Implements Global.ESRI.ArcGIS.Geoprocessing.IDEUtilities.RefreshCatalogParent
            Set(value As Boolean)
                Throw New NotImplementedException()
            End Set
        End Property

        Public Function MakeDataElement(catalogPath As String, pBrowseOptions As ESRI.ArcGIS.Geodatabase.IDEBrowseOptions, pType As ESRI.ArcGIS.Geodatabase.IGPDataType) As ESRI.ArcGIS.Geodatabase.IDataElement Implements Global.ESRI.ArcGIS.Geoprocessing.IDEUtilities.MakeDataElement
            Throw New NotImplementedException()
        End Function

        Public Sub RefreshCatalog(pElement As ESRI.ArcGIS.Geodatabase.IDataElement) Implements Global.ESRI.ArcGIS.Geoprocessing.IDEUtilities.RefreshCatalog
            Throw New NotImplementedException()
        End Sub

    End Class

    Public Class DEUtilitiesClass
        Inherits DEUtilities
    End Class

    Partial Public Class GPParameter
        Implements Global.ESRI.ArcGIS.Geoprocessing.IGPParameterEdit, Global.ESRI.ArcGIS.Geoprocessing.IGPParameter

        Public WriteOnly Property DataType As ESRI.ArcGIS.Geodatabase.IGPDataType Implements Global.ESRI.ArcGIS.Geoprocessing.IGPParameterEdit.DataType
            Set(value As ESRI.ArcGIS.Geodatabase.IGPDataType)
                Throw New NotImplementedException()
            End Set
        End Property

        Public WriteOnly Property Value As ESRI.ArcGIS.Geodatabase.IGPValue Implements Global.ESRI.ArcGIS.Geoprocessing.IGPParameterEdit.Value
            Set(value As ESRI.ArcGIS.Geodatabase.IGPValue)
                Throw New NotImplementedException()
            End Set
        End Property

        Public WriteOnly Property Direction As esriGPParameterDirection Implements Global.ESRI.ArcGIS.Geoprocessing.IGPParameterEdit.Direction
            Set(value As esriGPParameterDirection)
                Throw New NotImplementedException()
            End Set
        End Property

        Public WriteOnly Property DisplayName As String Implements Global.ESRI.ArcGIS.Geoprocessing.IGPParameterEdit.DisplayName
            Set(value As String)
                Throw New NotImplementedException()
            End Set
        End Property

        Public WriteOnly Property Enabled As Boolean Implements Global.ESRI.ArcGIS.Geoprocessing.IGPParameterEdit.Enabled
            Set(value As Boolean)
                Throw New NotImplementedException()
            End Set
        End Property

        Public WriteOnly Property Name As String Implements Global.ESRI.ArcGIS.Geoprocessing.IGPParameterEdit.Name
            Set(value As String)
                Throw New NotImplementedException()
            End Set
        End Property

        Public WriteOnly Property ParameterType As esriGPParameterType Implements Global.ESRI.ArcGIS.Geoprocessing.IGPParameterEdit.ParameterType
            Set(value As esriGPParameterType)
                Throw New NotImplementedException()
            End Set
        End Property

        Public WriteOnly Property Domain As ESRI.ArcGIS.Geodatabase.IGPDomain Implements Global.ESRI.ArcGIS.Geoprocessing.IGPParameterEdit.Domain
            Set(value As ESRI.ArcGIS.Geodatabase.IGPDomain)
                Throw New NotImplementedException()
            End Set
        End Property

        Public WriteOnly Property ControlCLSID As ESRI.ArcGIS.esriSystem.UID Implements Global.ESRI.ArcGIS.Geoprocessing.IGPParameterEdit.ControlCLSID
            Set(value As ESRI.ArcGIS.esriSystem.UID)
                Throw New NotImplementedException()
            End Set
        End Property

        Public Sub AddDependency(dependency As String) Implements Global.ESRI.ArcGIS.Geoprocessing.IGPParameterEdit.AddDependency
            Throw New NotImplementedException()
        End Sub

        Public ReadOnly Property IGPParameter_Value As ESRI.ArcGIS.Geodatabase.IGPValue Implements Global.ESRI.ArcGIS.Geoprocessing.IGPParameter.Value
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public ReadOnly Property IGPParameter_DisplayName As String Implements Global.ESRI.ArcGIS.Geoprocessing.IGPParameter.DisplayName
            Get
                Throw New NotImplementedException()
            End Get
        End Property

    End Class

    Public Class GPParameterClass
        Inherits GPParameter
    End Class

    Partial Public Class GPValueTableType
        Implements Global.ESRI.ArcGIS.Geoprocessing.IGPValueTableType, Global.ESRI.ArcGIS.Geodatabase.IGPDataType

        Public Sub AddDataType(DataType As ESRI.ArcGIS.Geodatabase.IGPDataType, Name As String, Width As Integer, Domain As ESRI.ArcGIS.Geodatabase.IGPDomain) Implements Global.ESRI.ArcGIS.Geoprocessing.IGPValueTableType.AddDataType
            Throw New NotImplementedException()
        End Sub

    End Class

    Public Class GPValueTableTypeClass
        Inherits GPValueTableType
    End Class

    Partial Public Class GPValueTable
        Implements Global.ESRI.ArcGIS.Geoprocessing.IGPValueTable, Global.ESRI.ArcGIS.Geodatabase.IGPValue

        Public Sub AddDataType(DataType As ESRI.ArcGIS.Geodatabase.IGPDataType) Implements Global.ESRI.ArcGIS.Geoprocessing.IGPValueTable.AddDataType
            Throw New NotImplementedException()
        End Sub

        Public ReadOnly Property RecordCount As Integer Implements Global.ESRI.ArcGIS.Geoprocessing.IGPValueTable.RecordCount
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public Function GetValue(row As Integer, col As Integer) As ESRI.ArcGIS.Geodatabase.IGPValue Implements Global.ESRI.ArcGIS.Geoprocessing.IGPValueTable.GetValue
            Throw New NotImplementedException()
        End Function

        Public Function IsEmpty() As Boolean Implements Global.ESRI.ArcGIS.Geodatabase.IGPValue.IsEmpty
            Throw New NotImplementedException()
        End Function

        Public Function GetAsText() As String Implements Global.ESRI.ArcGIS.Geodatabase.IGPValue.GetAsText
            Throw New NotImplementedException()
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

    Partial Public Class GPFeatureLayer
        Implements Global.ESRI.ArcGIS.Geodatabase.IGPValue

        Public Function IsEmpty() As Boolean Implements Global.ESRI.ArcGIS.Geodatabase.IGPValue.IsEmpty
            Throw New NotImplementedException()
        End Function

        Public Function GetAsText() As String Implements Global.ESRI.ArcGIS.Geodatabase.IGPValue.GetAsText
            Throw New NotImplementedException()
        End Function

    End Class

    Public Class GPFeatureLayerClass
        Inherits GPFeatureLayer
    End Class

    Partial Public Class GPFeatureClassDomain
        Implements Global.ESRI.ArcGIS.Geoprocessing.IGPFeatureClassDomain, Global.ESRI.ArcGIS.Geodatabase.IGPDomain

        Public Sub AddType(shapeType As ESRI.ArcGIS.Geometry.esriGeometryType) Implements Global.ESRI.ArcGIS.Geoprocessing.IGPFeatureClassDomain.AddType
            Throw New NotImplementedException()
        End Sub

    End Class

    Public Class GPFeatureClassDomainClass
        Inherits GPFeatureClassDomain
    End Class

    Partial Public Class GPFieldDomain
        Implements Global.ESRI.ArcGIS.Geoprocessing.IGPFieldDomain, Global.ESRI.ArcGIS.Geodatabase.IGPDomain

        Public Sub AddType(FieldType As ESRI.ArcGIS.Geodatabase.esriFieldType) Implements Global.ESRI.ArcGIS.Geoprocessing.IGPFieldDomain.AddType
            Throw New NotImplementedException()
        End Sub

    End Class

    Public Class GPFieldDomainClass
        Inherits GPFieldDomain
    End Class

    Partial Public Class GPCodedValueDomain
        Implements Global.ESRI.ArcGIS.Geoprocessing.IGPCodedValueDomain, Global.ESRI.ArcGIS.Geodatabase.IGPDomain

        Public Sub AddStringCode(Value As String, Name As String) Implements Global.ESRI.ArcGIS.Geoprocessing.IGPCodedValueDomain.AddStringCode
            Throw New NotImplementedException()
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
        Implements Global.ESRI.ArcGIS.Geodatabase.IGPValue

        Public Function IsEmpty() As Boolean Implements Global.ESRI.ArcGIS.Geodatabase.IGPValue.IsEmpty
            Throw New NotImplementedException()
        End Function

        Public Function GetAsText() As String Implements Global.ESRI.ArcGIS.Geodatabase.IGPValue.GetAsText
            Throw New NotImplementedException()
        End Function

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

    Partial Public Class GPDouble
        Implements Global.ESRI.ArcGIS.Geodatabase.IGPValue

        Public Function IsEmpty() As Boolean Implements Global.ESRI.ArcGIS.Geodatabase.IGPValue.IsEmpty
            Throw New NotImplementedException()
        End Function

        Public Function GetAsText() As String Implements Global.ESRI.ArcGIS.Geodatabase.IGPValue.GetAsText
            Throw New NotImplementedException()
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

    Partial Public Class GPBoolean
        Implements Global.ESRI.ArcGIS.Geoprocessing.IGPBoolean, Global.ESRI.ArcGIS.Geodatabase.IGPValue

        Public ReadOnly Property Value As Boolean Implements Global.ESRI.ArcGIS.Geoprocessing.IGPBoolean.Value
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public Function IsEmpty() As Boolean Implements Global.ESRI.ArcGIS.Geodatabase.IGPValue.IsEmpty
            Throw New NotImplementedException()
        End Function

        Public Function GetAsText() As String Implements Global.ESRI.ArcGIS.Geodatabase.IGPValue.GetAsText
            Throw New NotImplementedException()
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

    Partial Public Class GPSpatialReference
        Implements Global.ESRI.ArcGIS.Geoprocessing.IGPSpatialReference, Global.ESRI.ArcGIS.Geodatabase.IGPValue

        Public ReadOnly Property SpatialReference As ESRI.ArcGIS.Geometry.ISpatialReference Implements Global.ESRI.ArcGIS.Geoprocessing.IGPSpatialReference.SpatialReference
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public Function IsEmpty() As Boolean Implements Global.ESRI.ArcGIS.Geodatabase.IGPValue.IsEmpty
            Throw New NotImplementedException()
        End Function

        Public Function GetAsText() As String Implements Global.ESRI.ArcGIS.Geodatabase.IGPValue.GetAsText
            Throw New NotImplementedException()
        End Function

    End Class

    Public Class GPSpatialReferenceClass
        Inherits GPSpatialReference
    End Class

End Namespace
