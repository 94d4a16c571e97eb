Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

''' <summary>The small shapefiles that the tests write in a folder of their own.</summary>
Friend Module TestShapefiles

    ''' <summary>A new shapefile class in sFolder; fields as "NAME:I" (integer), ":D" (double) or ":S" (text).</summary>
    Function NewShapefile(sFolder As String, sName As String, geometryType As esriGeometryType, bZ As Boolean, bM As Boolean, ParamArray sFields() As String) As IFeatureClass
        ' The Z and M flags are set on the geometry definition, which the Shape field carries
        ' below.
        Dim pDef As IGeometryDefEdit = New GeometryDef
        pDef.GeometryType_2 = geometryType
        pDef.HasZ_2 = bZ
        pDef.HasM_2 = bM
        Dim pFields As IFieldsEdit = New Fields
        ' FID and Shape always come first, ahead of any fields from sFields.
        pFields.AddField(NewField("FID", esriFieldType.esriFieldTypeOID))
        Dim pShape As IFieldEdit = CType(NewField("Shape", esriFieldType.esriFieldTypeGeometry), IFieldEdit)
        pShape.GeometryDef_2 = CType(pDef, IGeometryDef)
        pFields.AddField(CType(pShape, IField))
        For Each sField As String In sFields
            Dim sParts() As String = sField.Split(":"c)
            pFields.AddField(NewField(sParts(0), If(sParts(1) = "I", esriFieldType.esriFieldTypeInteger, If(sParts(1) = "D", esriFieldType.esriFieldTypeDouble, esriFieldType.esriFieldTypeString))))
        Next
        ' The folder has to exist already, and the workspace factory opens it as a shapefile
        ' folder.
        Dim pWorkspace = CType(New ShapefileWorkspaceFactory().OpenFromFile(sFolder, 0), IFeatureWorkspace)
        ' No CLSID or extension is passed, so this makes a simple feature class whose geometry
        ' field is the "Shape" field added above.
        Return pWorkspace.CreateFeatureClass(sName, CType(pFields, IFields), Nothing, Nothing, esriFeatureType.esriFTSimple, "Shape", "")
    End Function

    Private Function NewField(sName As String, fieldType As esriFieldType) As IField
        ' Only the name and type are set, so every other field property keeps its default.
        Dim pField As IFieldEdit = New Field
        pField.Name_2 = sName
        pField.Type_2 = fieldType
        Return CType(pField, IField)
    End Function

End Module
