' Stand-in for ESRI ArcObjects (ESRI.ArcGIS.Geodatabase): shapefile workspaces, feature classes, features and
' cursors that the add-in calls, not ArcObjects itself. Each shapefile is held in memory once per process and
' written back whole with NetTopologySuite.IO.Esri.Shapefile after every change.
Imports System.Text.RegularExpressions
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports NetTopologySuite.IO.Esri
Imports NetTopologySuite.IO.Esri.Dbf.Fields
Imports NtsGeometry = NetTopologySuite.Geometries.Geometry

Namespace ESRI.ArcGIS.Geodatabase

    ''' <summary>A folder of shapefiles.</summary>
    Friend Class ShapefileWorkspace
        Implements IWorkspace, IWorkspace2, IFeatureWorkspace, IDataset

        Private ReadOnly _path As String

        Friend Sub New(path As String)
            _path = path
        End Sub

        Public ReadOnly Property PathName As String Implements IWorkspace.PathName
            Get
                Return _path
            End Get
        End Property

        ''' <summary>Whether a shapefile of that name is in the folder.</summary>
        Public ReadOnly Property NameExists(DatasetType As esriDatasetType, Name As String) As Boolean Implements IWorkspace2.NameExists
            Get
                Return DatasetType = esriDatasetType.esriDTFeatureClass AndAlso IO.File.Exists(ShapefilePath(Name))
            End Get
        End Property

        Public Function OpenFeatureClass(Name As String) As IFeatureClass Implements IFeatureWorkspace.OpenFeatureClass
            Return New ShapefileFeatureClass(ShapefileTable.Open(ShapefilePath(Name)), Me)
        End Function

        ''' <summary>Writes an empty shapefile whose geometry comes from the shape field's GeometryDef.</summary>
        Public Function CreateFeatureClass(Name As String, Fields As IFields, CLSID As UID, EXTCLSID As UID, FeatureType As esriFeatureType, ShapeFieldName As String, ConfigKeyword As String) As IFeatureClass Implements IFeatureWorkspace.CreateFeatureClass
            Return New ShapefileFeatureClass(ShapefileTable.Create(ShapefilePath(Name), Fields, ShapeFieldName), Me)
        End Function

        Public ReadOnly Property Name As String Implements IDataset.Name
            Get
                Return IO.Path.GetFileName(_path)
            End Get
        End Property

        Public ReadOnly Property BrowseName As String Implements IDataset.BrowseName
            Get
                Return Name
            End Get
        End Property

        Public ReadOnly Property Category As String Implements IDataset.Category
            Get
                Return "Folder"
            End Get
        End Property

        Public ReadOnly Property Workspace As IWorkspace Implements IDataset.Workspace
            Get
                Return Me
            End Get
        End Property

        Public Function CanDelete() As Boolean Implements IDataset.CanDelete
            Return False
        End Function

        Public Sub Delete() Implements IDataset.Delete
            Throw New NotSupportedException("A shapefile workspace cannot be deleted.")
        End Sub

        ''' <summary>The .shp path of a class name given with or without ".shp".</summary>
        Private Function ShapefilePath(name As String) As String
            If Not name.EndsWith(".shp", StringComparison.OrdinalIgnoreCase) Then name &= ".shp"
            Return IO.Path.GetFullPath(IO.Path.Combine(_path, name))
        End Function

    End Class

    ''' <summary>One feature's stored shape and values (indexed like the fields; OID and shape slots unused).</summary>
    Friend Class ShapefileRow
        Friend Oid As Integer
        Friend Shape As NtsGeometry
        Friend Values As Object()
    End Class

    ''' <summary>The in-memory content of one shapefile, shared by every open of its path.</summary>
    Friend Class ShapefileTable

        Private Shared ReadOnly _open As New Dictionary(Of String, ShapefileTable)(StringComparer.OrdinalIgnoreCase)

        Friend ReadOnly Path As String
        Friend ReadOnly Fields As Fields
        Friend ReadOnly GeometryType As esriGeometryType
        Friend ReadOnly HasZ As Boolean
        Friend ReadOnly HasM As Boolean
        Friend ReadOnly SpatialReference As ISpatialReference
        Friend ReadOnly Rows As New List(Of ShapefileRow)
        Private ReadOnly _prj As String
        Private _nextOid As Integer

        Private Sub New(path As String, fields As Fields, geometryType As esriGeometryType, hasZ As Boolean, hasM As Boolean, spatialReference As ISpatialReference, prj As String)
            Me.Path = path
            Me.Fields = fields
            Me.GeometryType = geometryType
            Me.HasZ = hasZ
            Me.HasM = hasM
            Me.SpatialReference = spatialReference
            _prj = prj
        End Sub

        ''' <summary>The table of an existing shapefile, read on its first open.</summary>
        Friend Shared Function Open(path As String) As ShapefileTable
            SyncLock _open
                Dim table As ShapefileTable = Nothing
                If _open.TryGetValue(path, table) Then Return table
                ' Failures here and in the other shapefile classes are .NET exceptions such as
                ' FileNotFoundException, IOException or ArgumentException, whereas ArcObjects
                ' raises COMException, so a handler written for one misses the other.
                If Not IO.File.Exists(path) Then Throw New IO.FileNotFoundException("Feature class not found: " & path, path)
                table = Load(path)
                _open(path) = table
                Return table
            End SyncLock
        End Function

        ''' <summary>A new, empty shapefile written at once; names longer than 10 characters are cut.</summary>
        Friend Shared Function Create(path As String, fields As IFields, shapeFieldName As String) As ShapefileTable
            If IO.File.Exists(path) Then Throw New IO.IOException("Feature class already exists: " & path)
            Dim shapeIndex = -1
            For i = 0 To fields.FieldCount - 1
                If fields.Field(i).Type = esriFieldType.esriFieldTypeGeometry AndAlso (shapeIndex < 0 OrElse String.Equals(fields.Field(i).Name, shapeFieldName, StringComparison.OrdinalIgnoreCase)) Then shapeIndex = i
            Next
            If shapeIndex < 0 Then Throw New ArgumentException("The fields have no shape field.")
            Dim def = fields.Field(shapeIndex).GeometryDef
            Dim sr = If(def.SpatialReference, SpatialReferenceFromWkt(""))
            Dim tableFields = BaseFields(def.GeometryType, def.HasZ, def.HasM, sr)
            Dim table As New ShapefileTable(path, tableFields, def.GeometryType, def.HasZ, def.HasM, sr, SpatialReferenceToWkt(sr))
            For i = 0 To fields.FieldCount - 1
                Dim t = fields.Field(i).Type
                If t <> esriFieldType.esriFieldTypeOID AndAlso t <> esriFieldType.esriFieldTypeGeometry Then tableFields.AddField(DbaseField(fields.Field(i)))
            Next
            table.Write()
            SyncLock _open
                _open(path) = table
            End SyncLock
            Return table
        End Function

        ''' <summary>The "FID" and "Shape" fields that lead every shapefile's fields.</summary>
        Private Shared Function BaseFields(geometryType As esriGeometryType, hasZ As Boolean, hasM As Boolean, sr As ISpatialReference) As Fields
            Dim result As New Fields
            result.AddField(New Field With {.Name_2 = "FID", .Type_2 = esriFieldType.esriFieldTypeOID, .Length_2 = 4, .IsNullable_2 = False, .Editable_2 = False})
            Dim def As New GeometryDef With {.GeometryType_2 = geometryType, .HasZ_2 = hasZ, .HasM_2 = hasM, .SpatialReference_2 = sr}
            result.AddField(New Field With {.Name_2 = "Shape", .Type_2 = esriFieldType.esriFieldTypeGeometry, .GeometryDef_2 = def})
            Return result
        End Function

        ''' <summary>A copy of an attribute field as dBASE keeps it: name cut to 10 characters, unsupported types as String.</summary>
        Private Shared Function DbaseField(source As IField) As IField
            Dim copy = DirectCast(DirectCast(source, IClone).Clone(), Field)
            If source.Name.Length > 10 Then copy.Name_2 = source.Name.Substring(0, 10)
            Select Case source.Type
                Case esriFieldType.esriFieldTypeSmallInteger, esriFieldType.esriFieldTypeInteger, esriFieldType.esriFieldTypeSingle,
                     esriFieldType.esriFieldTypeDouble, esriFieldType.esriFieldTypeString, esriFieldType.esriFieldTypeDate
                Case Else
                    copy.Type_2 = esriFieldType.esriFieldTypeString
            End Select
            If copy.Type = esriFieldType.esriFieldTypeString AndAlso (copy.Length <= 0 OrElse copy.Length > 254) Then copy.Length_2 = If(copy.Length <= 0, 50, 254)
            Return copy
        End Function

        Private Shared Function Load(path As String) As ShapefileTable
            Dim prjPath = IO.Path.ChangeExtension(path, ".prj")
            Dim prj = If(IO.File.Exists(prjPath), IO.File.ReadAllText(prjPath), "")
            Using reader = Shapefile.OpenRead(path)
                Dim shapeType = reader.ShapeType
                Dim rows As New List(Of ShapefileRow)
                Dim hasM = shapeType.HasM()
                While reader.Read()
                    Dim values(reader.Fields.Count + 1) As Object
                    For i = 0 To reader.Fields.Count - 1
                        values(i + 2) = reader.Fields(i).Value
                    Next
                    rows.Add(New ShapefileRow With {.Oid = rows.Count, .Shape = reader.Geometry, .Values = values})
                End While
                ' A ZM shapefile holds M only where some M value is set.
                If shapeType.HasZ() Then hasM = rows.Exists(Function(r) r.Shape IsNot Nothing AndAlso System.Array.Exists(r.Shape.Coordinates, Function(c) Not Double.IsNaN(c.M)))
                Dim geometryType = If(shapeType.IsPoint(), esriGeometryType.esriGeometryPoint, If(shapeType.IsMultiPoint(), esriGeometryType.esriGeometryMultipoint,
                                   If(shapeType.IsPolyLine(), esriGeometryType.esriGeometryPolyline, esriGeometryType.esriGeometryPolygon)))
                Dim fields = BaseFields(geometryType, shapeType.HasZ(), hasM, SpatialReferenceFromWkt(prj))
                For i = 0 To reader.Fields.Count - 1
                    Dim f = reader.Fields(i)
                    Dim type = esriFieldType.esriFieldTypeString
                    If TypeOf f Is DbfNumericInt32Field Then
                        type = If(f.Length <= 5, esriFieldType.esriFieldTypeSmallInteger, esriFieldType.esriFieldTypeInteger)
                    ElseIf TypeOf f Is DbfFloatField Then
                        type = esriFieldType.esriFieldTypeSingle
                    ElseIf TypeOf f Is DbfNumericDoubleField OrElse TypeOf f Is DbfNumericInt64Field OrElse TypeOf f Is DbfNumericDecimalField Then
                        type = esriFieldType.esriFieldTypeDouble
                    ElseIf TypeOf f Is DbfDateField Then
                        type = esriFieldType.esriFieldTypeDate
                    End If
                    fields.AddField(New Field With {.Name_2 = f.Name, .Type_2 = type, .Length_2 = f.Length, .Precision_2 = f.Length, .Scale_2 = f.NumericScale})
                Next
                Dim table As New ShapefileTable(path, fields, geometryType, shapeType.HasZ(), hasM, fields.Field(1).GeometryDef.SpatialReference, prj)
                For Each row In rows
                    For i = 2 To fields.FieldCount - 1
                        row.Values(i) = ToFieldType(fields.Field(i), row.Values(i))
                    Next
                Next
                table.Rows.AddRange(rows)
                table._nextOid = rows.Count
                Return table
            End Using
        End Function

        ''' <summary>A value converted to a field's type (DBNull for Nothing; strings cut to the field length).</summary>
        Friend Shared Function ToFieldType(field As IField, value As Object) As Object
            If value Is Nothing OrElse IsDBNull(value) Then Return DBNull.Value
            Select Case field.Type
                Case esriFieldType.esriFieldTypeSmallInteger : Return CShort(value)
                Case esriFieldType.esriFieldTypeInteger, esriFieldType.esriFieldTypeOID : Return CInt(value)
                Case esriFieldType.esriFieldTypeSingle : Return CSng(value)
                Case esriFieldType.esriFieldTypeDouble : Return CDbl(value)
                Case esriFieldType.esriFieldTypeDate : Return CDate(value)
            End Select
            Dim text = CStr(value)
            If field.Length > 0 AndAlso text.Length > field.Length Then text = text.Substring(0, field.Length)
            Return text
        End Function

        ''' <summary>Adds a row and returns its new OID.</summary>
        Friend Function Insert(shape As NtsGeometry, values As Object()) As Integer
            Dim row As New ShapefileRow With {.Oid = _nextOid, .Shape = shape, .Values = values}
            ' OIDs keep growing within the process, and a deleted OID is not reused. Load numbers
            ' rows from 0 by position, so after deletes and a reload the OIDs shift, as a
            ' shapefile's FIDs are record numbers.
            _nextOid += 1
            Rows.Add(row)
            Write()
            Return row.Oid
        End Function

        ''' <summary>The row with that OID, Nothing when there is none.</summary>
        Friend Function Find(oid As Integer) As ShapefileRow
            Return Rows.Find(Function(r) r.Oid = oid)
        End Function

        Friend Sub Update(oid As Integer, shape As NtsGeometry, values As Object())
            Dim row = Find(oid)
            If row Is Nothing Then Throw New InvalidOperationException("The feature " & oid & " no longer exists.")
            row.Shape = shape
            row.Values = CType(values.Clone(), Object())
            ReDim Preserve row.Values(Fields.FieldCount - 1)
            Write()
        End Sub

        Friend Sub Delete(oid As Integer)
            Rows.RemoveAll(Function(r) r.Oid = oid)
            Write()
        End Sub

        Friend Sub AddField(field As IField)
            Fields.AddField(DbaseField(field))
            For Each row In Rows
                ReDim Preserve row.Values(Fields.FieldCount - 1)
                row.Values(Fields.FieldCount - 1) = DBNull.Value
            Next
            Write()
        End Sub

        Friend Sub DeleteField(index As Integer)
            Fields.RemoveAt(index)
            For Each row In Rows
                Dim values = row.Values.ToList()
                values.RemoveAt(index)
                row.Values = values.ToArray()
            Next
            Write()
        End Sub

        ''' <summary>Removes the shapefile's files and forgets the table.</summary>
        Friend Sub DeleteFiles()
            SyncLock _open
                _open.Remove(Path)
            End SyncLock
            For Each extension In {".shp", ".shx", ".dbf", ".prj", ".cpg"}
                IO.File.Delete(IO.Path.ChangeExtension(Path, extension))
            Next
        End Sub

        ''' <summary>Writes the whole table to the shapefile and its .prj.</summary>
        Private Sub Write()
            Dim dbfFields As New List(Of DbfField)
            For i = 2 To Fields.FieldCount - 1
                Dim f = Fields.Field(i)
                Select Case f.Type
                    Case esriFieldType.esriFieldTypeSmallInteger : dbfFields.Add(New DbfNumericInt32Field(f.Name, 5))
                    Case esriFieldType.esriFieldTypeInteger : dbfFields.Add(New DbfNumericInt32Field(f.Name, 9))
                    Case esriFieldType.esriFieldTypeSingle : dbfFields.Add(New DbfFloatField(f.Name))
                    Case esriFieldType.esriFieldTypeDouble : dbfFields.Add(New DbfNumericDoubleField(f.Name))
                    Case esriFieldType.esriFieldTypeDate : dbfFields.Add(New DbfDateField(f.Name))
                    Case Else : dbfFields.Add(New DbfCharacterField(f.Name, f.Length))
                End Select
            Next
            Dim baseType = Choose(GeometryType, "Point", "MultiPoint", "PolyLine", "Polygon").ToString()
            Dim shapeType = CType([Enum].Parse(GetType(ShapeType), baseType & If(HasZ, "ZM", If(HasM, "M", ""))), ShapeType)
            ' A feature without a shape is written as an empty geometry (a null shape).
            Dim factory = NetTopologySuite.NtsGeometryServices.Instance.CreateGeometryFactory()
            Dim empty = CType(Choose(GeometryType, factory.CreatePoint(), factory.CreateMultiPoint(), factory.CreateMultiLineString(), factory.CreateMultiPolygon()), NtsGeometry)
            Using writer = Shapefile.OpenWrite(Path, New Shapefiles.Writers.ShapefileWriterOptions(shapeType, dbfFields.ToArray()))
                For Each row In Rows
                    writer.Geometry = If(row.Shape, empty)
                    For i = 2 To Fields.FieldCount - 1
                        Dim value = row.Values(i)
                        If IsDBNull(value) Then value = Nothing
                        If TypeOf value Is Short Then value = CInt(value)
                        If TypeOf value Is Single Then value = CDbl(value)
                        writer.Fields(i - 2).Value = value
                    Next
                    writer.Write()
                Next
            End Using
            If _prj <> "" Then IO.File.WriteAllText(IO.Path.ChangeExtension(Path, ".prj"), _prj)
        End Sub

    End Class

    ''' <summary>A shapefile as a feature class: "FID" first, "Shape" second, then the dBASE fields.</summary>
    Friend Class ShapefileFeatureClass
        Implements IFeatureClass, IGeoDataset, IDataset

        Friend ReadOnly Table As ShapefileTable
        Private ReadOnly _workspace As ShapefileWorkspace

        Friend Sub New(table As ShapefileTable, workspace As ShapefileWorkspace)
            Me.Table = table
            _workspace = workspace
        End Sub

        Public ReadOnly Property ShapeType As esriGeometryType Implements IFeatureClass.ShapeType
            Get
                Return Table.GeometryType
            End Get
        End Property

        Public ReadOnly Property ShapeFieldName As String Implements IFeatureClass.ShapeFieldName
            Get
                Return "Shape"
            End Get
        End Property

        Public ReadOnly Property OIDFieldName As String Implements IFeatureClass.OIDFieldName
            Get
                Return "FID"
            End Get
        End Property

        Public ReadOnly Property AliasName As String Implements IFeatureClass.AliasName
            Get
                Return Name
            End Get
        End Property

        Public ReadOnly Property Fields As IFields Implements IFeatureClass.Fields
            Get
                Return Table.Fields
            End Get
        End Property

        Public ReadOnly Property FeatureDataset As IFeatureDataset Implements IFeatureClass.FeatureDataset
            Get
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property FeatureClassID As Integer Implements IFeatureClass.FeatureClassID
            Get
                Return -1
            End Get
        End Property

        Public Function FindField(Name As String) As Integer Implements IFeatureClass.FindField
            Return Table.Fields.FindField(Name)
        End Function

        Public ReadOnly Property FeatureCount(QueryFilter As IQueryFilter) As Integer Implements IFeatureClass.FeatureCount
            Get
                Dim terms = ParseWhere(QueryFilter)
                Return Table.Rows.Where(Function(r) Matches(r, terms)).Count()
            End Get
        End Property

        Public Function Search(filter As IQueryFilter, Recycling As Boolean) As IFeatureCursor Implements IFeatureClass.Search
            ' Recycling is ignored, so each NextFeature gives a new feature object, whereas
            ' ArcObjects reuses one object for every row when Recycling is True.
            Return New ShapefileCursor(Me, ParseWhere(filter))
        End Function

        Public Function Insert(useBuffering As Boolean) As IFeatureCursor Implements IFeatureClass.Insert
            Return New ShapefileCursor(Me, ParseWhere(Nothing))
        End Function

        Public Function CreateFeatureBuffer() As IFeatureBuffer Implements IFeatureClass.CreateFeatureBuffer
            Return New ShapefileFeature(Me, Nothing)
        End Function

        ''' <summary>A new stored feature without shape or values.</summary>
        Public Function CreateFeature() As IFeature Implements IFeatureClass.CreateFeature
            Dim values(Table.Fields.FieldCount - 1) As Object
            For i = 0 To values.Length - 1
                values(i) = DBNull.Value
            Next
            Return GetFeature(Table.Insert(Nothing, values))
        End Function

        Public Function GetFeature(ID As Integer) As IFeature Implements IFeatureClass.GetFeature
            Dim row = Table.Find(ID)
            If row Is Nothing Then Throw New ArgumentException("No feature with OID " & ID & ".")
            Return New ShapefileFeature(Me, row)
        End Function

        Public Sub AddField(Field As IField) Implements IFeatureClass.AddField
            Table.AddField(Field)
        End Sub

        Public Sub DeleteField(Field As IField) Implements IFeatureClass.DeleteField
            Dim index = FindField(Field.Name)
            If index < 2 Then Throw New ArgumentException("Field cannot be deleted: " & Field.Name)
            Table.DeleteField(index)
        End Sub

        Public ReadOnly Property SpatialReference As ISpatialReference Implements IGeoDataset.SpatialReference
            Get
                Return Table.SpatialReference
            End Get
        End Property

        ''' <summary>The box around all shapes (empty when there are none).</summary>
        Public ReadOnly Property Extent As IEnvelope Implements IGeoDataset.Extent
            Get
                Dim box As New NetTopologySuite.Geometries.Envelope
                For Each row In Table.Rows
                    If row.Shape IsNot Nothing Then box.ExpandToInclude(row.Shape.EnvelopeInternal)
                Next
                Dim result As New Envelope With {.SpatialReference = Table.SpatialReference}
                If Not box.IsNull Then
                    result.XMin = box.MinX : result.YMin = box.MinY : result.XMax = box.MaxX : result.YMax = box.MaxY
                End If
                Return result
            End Get
        End Property

        ''' <summary>A new stand-in shape of this class (its Z/M awareness and spatial reference); Nothing for Nothing.</summary>
        Friend Function ShapeOf(shape As NtsGeometry) As IGeometry
            If shape Is Nothing Then Return Nothing
            Dim result = FromNts(shape, Table.HasZ, Table.HasM)
            result.SpatialReference = Table.SpatialReference
            Return result
        End Function

        Public ReadOnly Property Name As String Implements IDataset.Name
            Get
                Return IO.Path.GetFileNameWithoutExtension(Table.Path)
            End Get
        End Property

        Public ReadOnly Property BrowseName As String Implements IDataset.BrowseName
            Get
                Return Name
            End Get
        End Property

        Public ReadOnly Property Category As String Implements IDataset.Category
            Get
                Return "Shapefile Feature Class"
            End Get
        End Property

        Public ReadOnly Property Workspace As IWorkspace Implements IDataset.Workspace
            Get
                Return _workspace
            End Get
        End Property

        Public Function CanDelete() As Boolean Implements IDataset.CanDelete
            Return True
        End Function

        ''' <summary>Removes the .shp/.shx/.dbf/.prj/.cpg files.</summary>
        Public Sub Delete() Implements IDataset.Delete
            Table.DeleteFiles()
        End Sub

        ''' <summary>The (field index, value text, quoted) terms of a `FIELD = value [AND ...]` where clause.</summary>
        Private Function ParseWhere(filter As IQueryFilter) As List(Of (Index As Integer, Text As String, Quoted As Boolean))
            Dim terms As New List(Of (Index As Integer, Text As String, Quoted As Boolean))
            If filter Is Nothing OrElse String.IsNullOrWhiteSpace(filter.WhereClause) Then Return terms
            ' Only `FIELD = value` terms joined by AND are accepted and anything else throws,
            ' unlike ArcObjects, which accepts shapefile SQL with OR, LIKE, IN, IS NULL and
            ' comparisons such as <.
            For Each part In Regex.Split(filter.WhereClause, "\s+AND\s+", RegexOptions.IgnoreCase)
                Dim m = Regex.Match(part, "^\s*[""\[]?(\w+)[""\]]?\s*=\s*('(?:[^']|'')*'|\S+)\s*$")
                If Not m.Success Then Throw New ArgumentException("Unsupported where clause: " & filter.WhereClause)
                Dim index = FindField(m.Groups(1).Value)
                If index < 0 Then Throw New ArgumentException("Field not found: " & m.Groups(1).Value)
                Dim text = m.Groups(2).Value
                Dim quoted = text.StartsWith("'")
                If quoted Then text = text.Substring(1, text.Length - 2).Replace("''", "'")
                terms.Add((index, text, quoted))
            Next
            Return terms
        End Function

        ''' <summary>Whether a row meets every term.</summary>
        Friend Function Matches(row As ShapefileRow, terms As List(Of (Index As Integer, Text As String, Quoted As Boolean))) As Boolean
            For Each term In terms
                Dim value = If(term.Index = 0, CObj(row.Oid), row.Values(term.Index))
                If IsDBNull(value) Then Return False
                Dim number As Double
                If term.Quoted OrElse TypeOf value Is String OrElse TypeOf value Is Date Then
                    If Not String.Equals(CStr(value).TrimEnd(), term.Text) Then Return False
                ElseIf Not Double.TryParse(term.Text, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, number) OrElse CDbl(value) <> number Then
                    Return False
                End If
            Next
            Return True
        End Function

    End Class

    ''' <summary>A feature of a shapefile, or a buffer for a new one (OID -1).</summary>
    Friend Class ShapefileFeature
        Implements IFeature, IFeatureBuffer

        Private ReadOnly _class As ShapefileFeatureClass
        Private ReadOnly _oid As Integer = -1
        Private _shape As IGeometry
        Private ReadOnly _values As Object()

        Friend Sub New(featureClass As ShapefileFeatureClass, row As ShapefileRow)
            _class = featureClass
            If row Is Nothing Then
                ReDim _values(featureClass.Table.Fields.FieldCount - 1)
                For i = 0 To _values.Length - 1
                    _values(i) = DBNull.Value
                Next
            Else
                _oid = row.Oid
                _values = CType(row.Values.Clone(), Object())
                _shape = featureClass.ShapeOf(row.Shape)
            End If
        End Sub

        Public Property Shape As IGeometry Implements IFeature.Shape, IFeatureBuffer.Shape
            Get
                Return _shape
            End Get
            Set(value As IGeometry)
                _shape = value
            End Set
        End Property

        ''' <summary>An independent copy of the shape.</summary>
        Public ReadOnly Property ShapeCopy As IGeometry Implements IFeature.ShapeCopy
            Get
                Return _class.ShapeOf(ToNts(_shape))
            End Get
        End Property

        ''' <summary>The OID, the shape or an attribute (DBNull.Value when null) by field index.</summary>
        Public Property Value(Index As Integer) As Object Implements IFeature.Value, IFeatureBuffer.Value
            Get
                Select Case Fields.Field(Index).Type
                    Case esriFieldType.esriFieldTypeOID : Return _oid
                    Case esriFieldType.esriFieldTypeGeometry : Return _shape
                End Select
                Return _values(Index)
            End Get
            Set(value As Object)
                Select Case Fields.Field(Index).Type
                    Case esriFieldType.esriFieldTypeOID
                    Case esriFieldType.esriFieldTypeGeometry : _shape = CType(value, IGeometry)
                    Case Else : _values(Index) = ShapefileTable.ToFieldType(Fields.Field(Index), value)
                End Select
            End Set
        End Property

        Public ReadOnly Property OID As Integer Implements IFeature.OID
            Get
                Return _oid
            End Get
        End Property

        Public ReadOnly Property Fields As IFields Implements IFeature.Fields, IFeatureBuffer.Fields
            Get
                Return _class.Table.Fields
            End Get
        End Property

        Public ReadOnly Property [Class] As Object Implements IFeature.Class
            Get
                Return _class
            End Get
        End Property

        ''' <summary>Writes the shape and values back to the shapefile.</summary>
        Public Sub Store() Implements IFeature.Store
            _class.Table.Update(_oid, ToNts(_shape), _values)
        End Sub

        Public Sub Delete() Implements IFeature.Delete
            _class.Table.Delete(_oid)
        End Sub

    End Class

    ''' <summary>Walks the matching rows in OID order, seeing rows added meanwhile; also inserts.</summary>
    Friend Class ShapefileCursor
        Implements IFeatureCursor

        Private ReadOnly _class As ShapefileFeatureClass
        Private ReadOnly _terms As List(Of (Index As Integer, Text As String, Quoted As Boolean))
        Private _lastOid As Integer = -1
        Private _position As Integer
        Private _current As IFeature

        Friend Sub New(featureClass As ShapefileFeatureClass, terms As List(Of (Index As Integer, Text As String, Quoted As Boolean)))
            _class = featureClass
            _terms = terms
        End Sub

        Public Function NextFeature() As IFeature Implements IFeatureCursor.NextFeature
            _current = Nothing
            Dim rows = _class.Table.Rows
            ' Back up over rows removed since the last call, then go on after the last OID.
            _position = Math.Min(_position, rows.Count)
            While _position > 0 AndAlso rows(_position - 1).Oid > _lastOid
                _position -= 1
            End While
            While _current Is Nothing AndAlso _position < rows.Count
                Dim row = rows(_position)
                _position += 1
                If row.Oid > _lastOid Then
                    _lastOid = row.Oid
                    If _class.Matches(row, _terms) Then _current = New ShapefileFeature(_class, row)
                End If
            End While
            Return _current
        End Function

        ''' <summary>Stores the buffer's shape and values as a new feature and returns its OID.</summary>
        Public Function InsertFeature(buffer As IFeatureBuffer) As Object Implements IFeatureCursor.InsertFeature
            Dim fields = _class.Table.Fields
            Dim values(fields.FieldCount - 1) As Object
            For i = 0 To values.Length - 1
                values(i) = If(i < 2, DBNull.Value, ShapefileTable.ToFieldType(fields.Field(i), buffer.Value(i)))
            Next
            Return _class.Table.Insert(ToNts(buffer.Shape), values)
        End Function

        ''' <summary>
        ''' This is empty because InsertFeature writes the shapefile at once and useBuffering is
        ''' ignored; in ArcObjects a buffered insert cursor writes only on Flush or release.
        ''' </summary>
        Public Sub Flush() Implements IFeatureCursor.Flush
        End Sub

        Public Sub UpdateFeature(Feature As IFeature) Implements IFeatureCursor.UpdateFeature
            ' Any cursor here can read, insert, update and delete; in ArcObjects only a cursor
            ' from IFeatureClass.Update updates or deletes, and only one from Insert inserts.
            Feature.Store()
        End Sub

        Public Sub DeleteFeature() Implements IFeatureCursor.DeleteFeature
            _current.Delete()
        End Sub

    End Class

End Namespace
