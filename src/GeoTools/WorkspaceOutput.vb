Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports GeoWizardsInterop

Namespace GeoTools
Partial Module WorkspaceHelpers

  ''' <summary>
  ''' Creates the shapefile feature class sOutName (a full path) with OID and shape fields and the
  ''' attribute fields of pTemplateFC, renamed for dBASE. fieldMap receives the source name to
  ''' target name pairs. The geometry is the one sGeometryKeyword names (POINT, MULTIPOINT,
  ''' POLYLINE, POLYGON), else the template's. sConfigKeyword is not used by shapefiles. A failure
  ''' is shown and gives Nothing.
  ''' </summary>
  Public Function CreateOutputFeatureClass(ByVal pTemplateFC As IFeatureClass, ByVal sOutName As String, ByVal sGeometryKeyword As String, _
                                           ByVal sConfigKeyword As String, ByVal fieldMap As Dictionary(Of String, String), _
                                           ByVal pSR As ISpatialReference, ByVal bZAware As Boolean, ByVal bMAware As Boolean) As IFeatureClass
    Try
      Dim geometryType As esriGeometryType = GeometryTypeOfKeyword(sGeometryKeyword)
      If geometryType = esriGeometryType.esriGeometryNull Then geometryType = pTemplateFC.ShapeType
      Dim pFields As IFields = ET_ConvertToDbfFields(pTemplateFC.Fields, fieldMap, sOutName)
      If pFields Is Nothing Then Return Nothing
      Dim pAttributes As New List(Of IField)
      For i As Integer = 0 To pFields.FieldCount - 1
        Dim fieldType As esriFieldType = pFields.Field(i).Type
        If fieldType <> esriFieldType.esriFieldTypeOID AndAlso fieldType <> esriFieldType.esriFieldTypeGeometry Then pAttributes.Add(pFields.Field(i))
      Next
      Dim sError As String = ""
      Dim pOutFC As IFeatureClass = ETGW_CoreClass.CreateOutput(sOutName, geometryType, bZAware, bMAware, pSR, pAttributes, sError)
      If pOutFC Is Nothing Then InputDialogs.ShowMessage(sError, "CreateOutputFeatureClass", False)
      Return pOutFC
    Catch ex As Exception
      InputDialogs.ShowMessage(ex.Message & sCR, "CreateOutputFeatureClass", False)
      Return Nothing
    End Try
  End Function

  ''' <summary>The geometry type a keyword names (POINT, MULTIPOINT, POLYLINE, POLYGON); esriGeometryNull for any other.</summary>
  Friend Function GeometryTypeOfKeyword(ByVal sKeyword As String) As esriGeometryType
    Select Case UCase(sKeyword)
      Case "POINT" : Return esriGeometryType.esriGeometryPoint
      Case "MULTIPOINT" : Return esriGeometryType.esriGeometryMultipoint
      Case "POLYLINE" : Return esriGeometryType.esriGeometryPolyline
      Case "POLYGON" : Return esriGeometryType.esriGeometryPolygon
    End Select
    Return esriGeometryType.esriGeometryNull
  End Function

  ''' <summary>
  ''' Writes one output row through pCursor: pGeometry as shape, the attributes of pSource that
  ''' fieldMap names (into their target fields), and pSource's OID into field iRefField unless it
  ''' is -1. Buffer fields that are not targets of the map keep what the caller set. sOutput (the
  ''' output's path or workspace kind) is not needed for shapefiles.
  ''' </summary>
  Public Sub InsertFeature(ByVal pCursor As IFeatureCursor, ByVal pBuffer As IFeatureBuffer, ByVal pSource As IFeature, _
                           ByVal pGeometry As IGeometry, ByVal iRefField As Integer, _
                           ByVal fieldMap As Dictionary(Of String, String), ByVal sOutput As String)
    pBuffer.Shape = pGeometry
    Dim pSourceFields As IFields = pSource.Fields
    For i As Integer = 0 To pSourceFields.FieldCount - 1
      Dim pField As IField = pSourceFields.Field(i)
      If pField.Type = esriFieldType.esriFieldTypeOID OrElse pField.Type = esriFieldType.esriFieldTypeGeometry Then Continue For
      If Not fieldMap.ContainsKey(pField.Name) Then Continue For
      Dim iTarget As Integer = pBuffer.Fields.FindField(fieldMap(pField.Name))
      If iTarget >= 0 Then pBuffer.Value(iTarget) = pSource.Value(i)
    Next
    If iRefField <> -1 Then pBuffer.Value(iRefField) = pSource.OID
    pCursor.InsertFeature(pBuffer)
  End Sub

  ''' <summary>
  ''' The kind of geodatabase the output path lies in (ET_GetWSType's personal, file or SDE), ""
  ''' for a plain folder of shapefiles, for which no output schema is prepared.
  ''' </summary>
  Public Function GetWorkspaceType(ByVal sPath As String) As String
    Dim sKind As String = ET_GetWSType(sPath)
    If sKind = sTYP_SHAPE Then Return ""
    Return sKind
  End Function

  ''' <summary>
  ''' The output fields for the first workspace kind: clones of pFields renamed for a geodatabase
  ''' (ET_ConvertToPGDBFields). fieldMap, when given, receives the renames. Nothing after a message
  ''' on failure, and the caller keeps its fields.
  ''' </summary>
  Public Function GetStandardFields(ByVal pFields As IFields, ByVal fieldMap As Dictionary(Of String, String)) As IFields
    If fieldMap Is Nothing Then fieldMap = New Dictionary(Of String, String)
    Return ET_ConvertToPGDBFields(pFields, fieldMap, "")
  End Function

  ''' <summary>
  ''' The output fields for the second workspace kind: clones of pFields cut to dBASE names and
  ''' types (ET_ConvertToDbfFields). Nothing after a message on failure.
  ''' </summary>
  Public Function GetWorkstationFields(ByVal pFields As IFields) As IFields
    Return ET_ConvertToDbfFields(pFields, New Dictionary(Of String, String), "")
  End Function

End Module
End Namespace
