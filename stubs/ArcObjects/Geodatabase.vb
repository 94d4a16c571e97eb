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

    Public Enum esriFeatureType
        esriFTSimple = 1
    End Enum

    Public Enum esriDatasetType
        esriDTFeatureClass = 5
    End Enum

    Public Interface IQueryFilter
        Property WhereClause As String
        Property SubFields As String
    End Interface

    Public Interface IWorkspace
        ReadOnly Property PathName As String
    End Interface

    Public Interface IWorkspace2
        ReadOnly Property NameExists(DatasetType As esriDatasetType, Name As String) As Boolean
    End Interface

    Public Interface IWorkspaceFactory
        Function OpenFromFile(fileName As String, hWnd As Integer) As IWorkspace
    End Interface

    Public Interface IFeatureWorkspace
        Function OpenFeatureClass(Name As String) As IFeatureClass
        Function CreateFeatureClass(Name As String, Fields As IFields, CLSID As UID, EXTCLSID As UID, FeatureType As esriFeatureType, ShapeFieldName As String, ConfigKeyword As String) As IFeatureClass
    End Interface

    Public Interface IDataset
        ReadOnly Property Name As String
        ReadOnly Property BrowseName As String
        ReadOnly Property Category As String
        ReadOnly Property Workspace As IWorkspace
        Function CanDelete() As Boolean
        Sub Delete()
    End Interface

    Public Interface IFeatureDataset
    End Interface

    Public Interface IGeoDataset
        ReadOnly Property SpatialReference As ESRI.ArcGIS.Geometry.ISpatialReference
        ReadOnly Property Extent As ESRI.ArcGIS.Geometry.IEnvelope
    End Interface

    Public Interface IGeometryDef
        ReadOnly Property GeometryType As ESRI.ArcGIS.Geometry.esriGeometryType
        ReadOnly Property HasZ As Boolean
        ReadOnly Property HasM As Boolean
        ReadOnly Property SpatialReference As ESRI.ArcGIS.Geometry.ISpatialReference
    End Interface

    Public Interface IGeometryDefEdit
        WriteOnly Property GeometryType_2 As ESRI.ArcGIS.Geometry.esriGeometryType
        WriteOnly Property HasZ_2 As Boolean
        WriteOnly Property HasM_2 As Boolean
        WriteOnly Property SpatialReference_2 As ESRI.ArcGIS.Geometry.ISpatialReference
    End Interface

    Public Interface IField
        ReadOnly Property Name As String
        ReadOnly Property Type As esriFieldType
        ReadOnly Property Length As Integer
        ReadOnly Property AliasName As String
        ReadOnly Property IsNullable As Boolean
        ReadOnly Property Editable As Boolean
        ReadOnly Property Precision As Integer
        ReadOnly Property Scale As Integer
        ReadOnly Property GeometryDef As IGeometryDef
    End Interface

    Public Interface IFieldEdit
        WriteOnly Property Name As String
        WriteOnly Property Type As esriFieldType
        WriteOnly Property Name_2 As String
        WriteOnly Property Type_2 As esriFieldType
        WriteOnly Property Length_2 As Integer
        WriteOnly Property AliasName_2 As String
        WriteOnly Property IsNullable_2 As Boolean
        WriteOnly Property Editable_2 As Boolean
        WriteOnly Property Precision_2 As Integer
        WriteOnly Property Scale_2 As Integer
        WriteOnly Property GeometryDef_2 As IGeometryDef
    End Interface

    Public Interface IFields
        ReadOnly Property FieldCount As Integer
        ReadOnly Property Field(Index As Integer) As IField
        Function FindField(Name As String) As Integer
    End Interface

    Public Interface IFieldsEdit
        WriteOnly Property FieldCount As Integer
        WriteOnly Property Field(Index As Integer) As IField
        WriteOnly Property FieldCount_2 As Integer
        WriteOnly Property Field_2(Index As Integer) As IField
        Function FindField(Name As String) As Integer
        Sub AddField(Field As IField)
    End Interface

    Public Interface IFeature
        Property Shape As ESRI.ArcGIS.Geometry.IGeometry
        ReadOnly Property ShapeCopy As ESRI.ArcGIS.Geometry.IGeometry
        Property Value(Index As Integer) As Object
        ReadOnly Property OID As Integer
        ReadOnly Property Fields As IFields
        ReadOnly Property [Class] As Object
        Sub Store()
        Sub Delete()
    End Interface

    Public Interface IFeatureBuffer
        Property Shape As ESRI.ArcGIS.Geometry.IGeometry
        Property Value(Index As Integer) As Object
        ReadOnly Property Fields As IFields
    End Interface

    Public Interface IFeatureCursor
        Function NextFeature() As IFeature
        Function InsertFeature(buffer As IFeatureBuffer) As Object
        Sub Flush()
        Sub UpdateFeature(Feature As IFeature)
        Sub DeleteFeature()
    End Interface

    Public Interface IFeatureClass
        ReadOnly Property ShapeType As ESRI.ArcGIS.Geometry.esriGeometryType
        ReadOnly Property ShapeFieldName As String
        ReadOnly Property OIDFieldName As String
        ReadOnly Property AliasName As String
        ReadOnly Property Fields As IFields
        ReadOnly Property FeatureDataset As IFeatureDataset
        ReadOnly Property FeatureClassID As Integer
        Function FindField(Name As String) As Integer
        ReadOnly Property FeatureCount(QueryFilter As IQueryFilter) As Integer
        Function Search(filter As IQueryFilter, Recycling As Boolean) As IFeatureCursor
        Function Insert(useBuffering As Boolean) As IFeatureCursor
        Function CreateFeatureBuffer() As IFeatureBuffer
        Function CreateFeature() As IFeature
        Function GetFeature(ID As Integer) As IFeature
        Sub AddField(Field As IField)
        Sub DeleteField(Field As IField)
    End Interface

    ''' <summary>An ordered field list; FindField ignores case and gives -1 for a missing name.</summary>
    Partial Public Class Fields
        Implements Global.ESRI.ArcGIS.Geodatabase.IFields, Global.ESRI.ArcGIS.Geodatabase.IFieldsEdit, Global.ESRI.ArcGIS.esriSystem.IClone

        Private ReadOnly _list As New List(Of IField)

        Public ReadOnly Property FieldCount As Integer Implements Global.ESRI.ArcGIS.Geodatabase.IFields.FieldCount
            Get
                Return _list.Count
            End Get
        End Property

        Public ReadOnly Property Field(Index As Integer) As IField Implements Global.ESRI.ArcGIS.Geodatabase.IFields.Field
            Get
                Return _list(Index)
            End Get
        End Property

        Public WriteOnly Property FieldCount_2 As Integer Implements Global.ESRI.ArcGIS.Geodatabase.IFieldsEdit.FieldCount, Global.ESRI.ArcGIS.Geodatabase.IFieldsEdit.FieldCount_2
            Set(value As Integer)
                While _list.Count > value
                    _list.RemoveAt(_list.Count - 1)
                End While
                While _list.Count < value
                    _list.Add(Nothing)
                End While
            End Set
        End Property

        Public WriteOnly Property Field_2(Index As Integer) As IField Implements Global.ESRI.ArcGIS.Geodatabase.IFieldsEdit.Field, Global.ESRI.ArcGIS.Geodatabase.IFieldsEdit.Field_2
            Set(value As IField)
                _list(Index) = value
            End Set
        End Property

        Public Function FindField(Name As String) As Integer Implements Global.ESRI.ArcGIS.Geodatabase.IFields.FindField, Global.ESRI.ArcGIS.Geodatabase.IFieldsEdit.FindField
            Return _list.FindIndex(Function(f) f IsNot Nothing AndAlso String.Equals(f.Name, Name, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Sub AddField(Field As IField) Implements Global.ESRI.ArcGIS.Geodatabase.IFieldsEdit.AddField
            _list.Add(Field)
        End Sub

        ''' <summary>Removes the field at Index (for IFeatureClass.DeleteField).</summary>
        Friend Sub RemoveAt(Index As Integer)
            _list.RemoveAt(Index)
        End Sub

        ''' <summary>A deep copy: every field is cloned.</summary>
        Public Function Clone() As IClone Implements Global.ESRI.ArcGIS.esriSystem.IClone.Clone
            Dim copy As New Fields
            For Each f In _list
                copy._list.Add(If(f Is Nothing, Nothing, CType(CType(f, IClone).Clone(), IField)))
            Next
            Return copy
        End Function

    End Class

    Public Class FieldsClass
        Inherits Fields
    End Class

    ''' <summary>A field definition; as a geoprocessing value its text is the field name.</summary>
    Partial Public Class Field
        Implements Global.ESRI.ArcGIS.Geodatabase.IField, Global.ESRI.ArcGIS.Geodatabase.IFieldEdit, Global.ESRI.ArcGIS.esriSystem.IClone, Global.ESRI.ArcGIS.Geodatabase.IGPValue

        Private _name As String = ""
        Private _type As esriFieldType
        Private _length As Integer
        Private _aliasName As String
        Private _isNullable As Boolean = True
        Private _editable As Boolean = True
        Private _precision As Integer
        Private _scale As Integer
        Private _geometryDef As IGeometryDef

        Public ReadOnly Property Name As String Implements Global.ESRI.ArcGIS.Geodatabase.IField.Name
            Get
                Return _name
            End Get
        End Property

        Public ReadOnly Property Type As esriFieldType Implements Global.ESRI.ArcGIS.Geodatabase.IField.Type
            Get
                Return _type
            End Get
        End Property

        Public ReadOnly Property Length As Integer Implements Global.ESRI.ArcGIS.Geodatabase.IField.Length
            Get
                Return _length
            End Get
        End Property

        ''' <summary>The alias, the name when none was set.</summary>
        Public ReadOnly Property AliasName As String Implements Global.ESRI.ArcGIS.Geodatabase.IField.AliasName
            Get
                Return If(String.IsNullOrEmpty(_aliasName), _name, _aliasName)
            End Get
        End Property

        Public ReadOnly Property IsNullable As Boolean Implements Global.ESRI.ArcGIS.Geodatabase.IField.IsNullable
            Get
                Return _isNullable
            End Get
        End Property

        Public ReadOnly Property Editable As Boolean Implements Global.ESRI.ArcGIS.Geodatabase.IField.Editable
            Get
                Return _editable
            End Get
        End Property

        Public ReadOnly Property Precision As Integer Implements Global.ESRI.ArcGIS.Geodatabase.IField.Precision
            Get
                Return _precision
            End Get
        End Property

        Public ReadOnly Property Scale As Integer Implements Global.ESRI.ArcGIS.Geodatabase.IField.Scale
            Get
                Return _scale
            End Get
        End Property

        Public ReadOnly Property GeometryDef As IGeometryDef Implements Global.ESRI.ArcGIS.Geodatabase.IField.GeometryDef
            Get
                Return _geometryDef
            End Get
        End Property

        Public WriteOnly Property Name_2 As String Implements Global.ESRI.ArcGIS.Geodatabase.IFieldEdit.Name, Global.ESRI.ArcGIS.Geodatabase.IFieldEdit.Name_2
            Set(value As String)
                _name = If(value, "")
            End Set
        End Property

        Public WriteOnly Property Type_2 As esriFieldType Implements Global.ESRI.ArcGIS.Geodatabase.IFieldEdit.Type, Global.ESRI.ArcGIS.Geodatabase.IFieldEdit.Type_2
            Set(value As esriFieldType)
                _type = value
            End Set
        End Property

        Public WriteOnly Property Length_2 As Integer Implements Global.ESRI.ArcGIS.Geodatabase.IFieldEdit.Length_2
            Set(value As Integer)
                _length = value
            End Set
        End Property

        Public WriteOnly Property AliasName_2 As String Implements Global.ESRI.ArcGIS.Geodatabase.IFieldEdit.AliasName_2
            Set(value As String)
                _aliasName = value
            End Set
        End Property

        Public WriteOnly Property IsNullable_2 As Boolean Implements Global.ESRI.ArcGIS.Geodatabase.IFieldEdit.IsNullable_2
            Set(value As Boolean)
                _isNullable = value
            End Set
        End Property

        Public WriteOnly Property Editable_2 As Boolean Implements Global.ESRI.ArcGIS.Geodatabase.IFieldEdit.Editable_2
            Set(value As Boolean)
                _editable = value
            End Set
        End Property

        Public WriteOnly Property Precision_2 As Integer Implements Global.ESRI.ArcGIS.Geodatabase.IFieldEdit.Precision_2
            Set(value As Integer)
                _precision = value
            End Set
        End Property

        Public WriteOnly Property Scale_2 As Integer Implements Global.ESRI.ArcGIS.Geodatabase.IFieldEdit.Scale_2
            Set(value As Integer)
                _scale = value
            End Set
        End Property

        Public WriteOnly Property GeometryDef_2 As IGeometryDef Implements Global.ESRI.ArcGIS.Geodatabase.IFieldEdit.GeometryDef_2
            Set(value As IGeometryDef)
                _geometryDef = value
            End Set
        End Property

        ''' <summary>A copy with its own GeometryDef.</summary>
        Public Function Clone() As IClone Implements Global.ESRI.ArcGIS.esriSystem.IClone.Clone
            Dim copy = DirectCast(MemberwiseClone(), Field)
            If _geometryDef IsNot Nothing Then
                copy._geometryDef = New GeometryDef With {.GeometryType_2 = _geometryDef.GeometryType, .HasZ_2 = _geometryDef.HasZ,
                    .HasM_2 = _geometryDef.HasM, .SpatialReference_2 = _geometryDef.SpatialReference}
            End If
            Return copy
        End Function

        Public Function IsEmpty() As Boolean Implements Global.ESRI.ArcGIS.Geodatabase.IGPValue.IsEmpty
            Return _name = ""
        End Function

        Public Function GetAsText() As String Implements Global.ESRI.ArcGIS.Geodatabase.IGPValue.GetAsText
            Return _name
        End Function

    End Class

    Public Class FieldClass
        Inherits Field
    End Class

    ''' <summary>The geometry type, Z/M awareness and spatial reference of a shape field.</summary>
    Public Class GeometryDef
        Implements IGeometryDef, IGeometryDefEdit

        Private _geometryType As ESRI.ArcGIS.Geometry.esriGeometryType
        Private _hasZ As Boolean
        Private _hasM As Boolean
        Private _spatialReference As ESRI.ArcGIS.Geometry.ISpatialReference

        Public ReadOnly Property GeometryType As ESRI.ArcGIS.Geometry.esriGeometryType Implements IGeometryDef.GeometryType
            Get
                Return _geometryType
            End Get
        End Property

        Public ReadOnly Property HasZ As Boolean Implements IGeometryDef.HasZ
            Get
                Return _hasZ
            End Get
        End Property

        Public ReadOnly Property HasM As Boolean Implements IGeometryDef.HasM
            Get
                Return _hasM
            End Get
        End Property

        Public ReadOnly Property SpatialReference As ESRI.ArcGIS.Geometry.ISpatialReference Implements IGeometryDef.SpatialReference
            Get
                Return _spatialReference
            End Get
        End Property

        Public WriteOnly Property GeometryType_2 As ESRI.ArcGIS.Geometry.esriGeometryType Implements IGeometryDefEdit.GeometryType_2
            Set(value As ESRI.ArcGIS.Geometry.esriGeometryType)
                _geometryType = value
            End Set
        End Property

        Public WriteOnly Property HasZ_2 As Boolean Implements IGeometryDefEdit.HasZ_2
            Set(value As Boolean)
                _hasZ = value
            End Set
        End Property

        Public WriteOnly Property HasM_2 As Boolean Implements IGeometryDefEdit.HasM_2
            Set(value As Boolean)
                _hasM = value
            End Set
        End Property

        Public WriteOnly Property SpatialReference_2 As ESRI.ArcGIS.Geometry.ISpatialReference Implements IGeometryDefEdit.SpatialReference_2
            Set(value As ESRI.ArcGIS.Geometry.ISpatialReference)
                _spatialReference = value
            End Set
        End Property

    End Class

    Public Class GeometryDefClass
        Inherits GeometryDef
    End Class

    ''' <summary>A filter with a where clause of `FIELD = value` terms joined by AND.</summary>
    Public Class QueryFilter
        Implements IQueryFilter

        Public Property WhereClause As String = "" Implements IQueryFilter.WhereClause
        ''' <summary>
        ''' This is only stored, so the shapefile cursors here always load every field, unlike
        ''' ArcObjects, which fetches just the listed fields.
        ''' </summary>
        Public Property SubFields As String = "*" Implements IQueryFilter.SubFields

    End Class

    Public Class QueryFilterClass
        Inherits QueryFilter
    End Class

End Namespace
