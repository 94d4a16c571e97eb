' Stand-in for ESRI ArcObjects (ESRI.ArcGIS.Geodatabase): the types and members that the add-in calls, not ArcObjects itself.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing

Namespace ESRI.ArcGIS.Geodatabase

    Public Enum esriFieldType
        esriFieldTypeSmallInteger = 0
        esriFieldTypeInteger = 1
        esriFieldTypeSingle = 2
        esriFieldTypeDouble = 3
        esriFieldTypeString = 4
        esriFieldTypeDate = 5
        esriFieldTypeOID = 6
        esriFieldTypeGeometry = 7
        esriFieldTypeBlob = 8
        esriFieldTypeRaster = 9
        esriFieldTypeGUID = 10
        esriFieldTypeGlobalID = 11
        esriFieldTypeXML = 12
    End Enum

    Public Interface IQueryFilter
    End Interface

    Public Interface IWorkspace
        ReadOnly Property PathName As String
    End Interface

    Public Interface IDataset
        ReadOnly Property Workspace As IWorkspace
    End Interface

    Public Interface IFeatureDataset
    End Interface

    Public Interface IGeoDataset
        ReadOnly Property SpatialReference As ESRI.ArcGIS.Geometry.ISpatialReference
    End Interface

    Public Interface IField
        ReadOnly Property Name As String
        ReadOnly Property Type As esriFieldType
    End Interface

    Public Interface IFieldEdit
        WriteOnly Property Name As String
        WriteOnly Property Type As esriFieldType
        WriteOnly Property Name_2 As String
        WriteOnly Property Type_2 As esriFieldType
    End Interface

    Public Interface IFields
        ReadOnly Property FieldCount As Integer
        ReadOnly Property Field(Index As Integer) As IField
    End Interface

    Public Interface IFieldsEdit
        WriteOnly Property FieldCount As Integer
        WriteOnly Property Field(Index As Integer) As IField
        Function FindField(Name As String) As Integer
        Sub AddField(Field As IField)
    End Interface

    Public Interface IFeature
        ReadOnly Property Shape As ESRI.ArcGIS.Geometry.IGeometry
        ReadOnly Property ShapeCopy As ESRI.ArcGIS.Geometry.IGeometry
        ReadOnly Property Value(Index As Integer) As Object
        ReadOnly Property OID As Integer
    End Interface

    Public Interface IFeatureBuffer
        WriteOnly Property Shape As ESRI.ArcGIS.Geometry.IGeometry
        WriteOnly Property Value(Index As Integer) As Object
    End Interface

    Public Interface IFeatureCursor
        Function NextFeature() As IFeature
        Function InsertFeature(buffer As IFeatureBuffer) As Object
    End Interface

    Public Interface IFeatureClass
        ReadOnly Property ShapeType As ESRI.ArcGIS.Geometry.esriGeometryType
        ReadOnly Property Fields As IFields
        ReadOnly Property FeatureDataset As IFeatureDataset
        ReadOnly Property FeatureClassID As Integer
        Function FindField(Name As String) As Integer
        ReadOnly Property FeatureCount(QueryFilter As IQueryFilter) As Integer
        Function Search(filter As IQueryFilter, Recycling As Boolean) As IFeatureCursor
        Function Insert(useBuffering As Boolean) As IFeatureCursor
        Function CreateFeatureBuffer() As IFeatureBuffer
    End Interface

    Partial Public Class Fields
        Implements Global.ESRI.ArcGIS.Geodatabase.IFields, Global.ESRI.ArcGIS.Geodatabase.IFieldsEdit, Global.ESRI.ArcGIS.esriSystem.IClone

        Public ReadOnly Property FieldCount As Integer Implements Global.ESRI.ArcGIS.Geodatabase.IFields.FieldCount
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public ReadOnly Property Field(Index As Integer) As IField Implements Global.ESRI.ArcGIS.Geodatabase.IFields.Field
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public WriteOnly Property IFieldsEdit_FieldCount As Integer Implements Global.ESRI.ArcGIS.Geodatabase.IFieldsEdit.FieldCount
            Set(value As Integer)
                Throw New NotImplementedException()
            End Set
        End Property

        Public WriteOnly Property IFieldsEdit_Field(Index As Integer) As IField Implements Global.ESRI.ArcGIS.Geodatabase.IFieldsEdit.Field
            Set(value As IField)
                Throw New NotImplementedException()
            End Set
        End Property

        Public Function FindField(Name As String) As Integer Implements Global.ESRI.ArcGIS.Geodatabase.IFieldsEdit.FindField
            Throw New NotImplementedException()
        End Function

        Public Sub AddField(Field As IField) Implements Global.ESRI.ArcGIS.Geodatabase.IFieldsEdit.AddField
            Throw New NotImplementedException()
        End Sub

        Public Function Clone() As IClone Implements Global.ESRI.ArcGIS.esriSystem.IClone.Clone
            Throw New NotImplementedException()
        End Function

    End Class

    Public Class FieldsClass
        Inherits Fields
    End Class

    Partial Public Class Field
        Implements Global.ESRI.ArcGIS.Geodatabase.IField, Global.ESRI.ArcGIS.Geodatabase.IFieldEdit, Global.ESRI.ArcGIS.esriSystem.IClone, Global.ESRI.ArcGIS.Geodatabase.IGPValue

        Public ReadOnly Property Name As String Implements Global.ESRI.ArcGIS.Geodatabase.IField.Name
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public ReadOnly Property Type As esriFieldType Implements Global.ESRI.ArcGIS.Geodatabase.IField.Type
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public WriteOnly Property IFieldEdit_Name As String Implements Global.ESRI.ArcGIS.Geodatabase.IFieldEdit.Name
            Set(value As String)
                Throw New NotImplementedException()
            End Set
        End Property

        Public WriteOnly Property IFieldEdit_Type As esriFieldType Implements Global.ESRI.ArcGIS.Geodatabase.IFieldEdit.Type
            Set(value As esriFieldType)
                Throw New NotImplementedException()
            End Set
        End Property

        Public WriteOnly Property Name_2 As String Implements Global.ESRI.ArcGIS.Geodatabase.IFieldEdit.Name_2
            Set(value As String)
                Throw New NotImplementedException()
            End Set
        End Property

        Public WriteOnly Property Type_2 As esriFieldType Implements Global.ESRI.ArcGIS.Geodatabase.IFieldEdit.Type_2
            Set(value As esriFieldType)
                Throw New NotImplementedException()
            End Set
        End Property

        Public Function Clone() As IClone Implements Global.ESRI.ArcGIS.esriSystem.IClone.Clone
            Throw New NotImplementedException()
        End Function

        Public Function IsEmpty() As Boolean Implements Global.ESRI.ArcGIS.Geodatabase.IGPValue.IsEmpty
            Throw New NotImplementedException()
        End Function

        Public Function GetAsText() As String Implements Global.ESRI.ArcGIS.Geodatabase.IGPValue.GetAsText
            Throw New NotImplementedException()
        End Function

    End Class

    Public Class FieldClass
        Inherits Field
    End Class

End Namespace
