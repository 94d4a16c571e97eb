Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace GeoTools
Partial Module GeoHelpers

  ''' <summary>The kind of workspace new outputs are written to: shapefiles.</summary>
  Public Function GetDefaultWorkspaceType() As String
    Return WorkspaceHelpers.sTYP_SHAPE
  End Function

  ''' <summary>The name of the class's shape field.</summary>
  Public Function GetShapeFieldName(ByVal pFC As IFeatureClass) As String
    Return pFC.ShapeFieldName
  End Function

  ''' <summary>The full path of the feature class: its workspace path and its name.</summary>
  Public Function GetFeatureClassPath(ByVal pFC As IFeatureClass) As String
    Dim pDataset As IDataset = CType(pFC, IDataset)
    Return IO.Path.Combine(pDataset.Workspace.PathName, pDataset.Name)
  End Function

  ''' <summary>
  ''' The default spacing of points for the helper program: a thousandth of the diagonal of the
  ''' class's extent.
  ''' </summary>
  Public Function Get_DefaultPointDensity(ByRef pFC As IFeatureClass) As Double
    Dim pExtent As IEnvelope = CType(pFC, IGeoDataset).Extent
    If pExtent Is Nothing Then Return 0
    Return Math.Sqrt(pExtent.Width * pExtent.Width + pExtent.Height * pExtent.Height) / 1000
  End Function

  ''' <summary>The decimal separator of the current culture, the one number formatting writes.</summary>
  Public Function Text_GetDecimalSeparator() As String
    Return System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
  End Function

  ''' <summary>
  ''' True when coordinates can be carried from one system to the other: both are known systems, or
  ''' both are unknown. A known and an unknown system cannot be projected.
  ''' </summary>
  Public Function ET_CanProjectCoordSystems(ByVal pSref1 As ISpatialReference, ByVal pSref2 As ISpatialReference) As Boolean
    Return (TypeOf pSref1 Is IUnknownCoordinateSystem) = (TypeOf pSref2 Is IUnknownCoordinateSystem)
  End Function

  ''' <summary>
  ''' The polygon buffered by dDistance (negative: inward). Nothing when the buffer fails or leaves
  ''' nothing. iPrecision is the caller's coordinate precision; the buffer needs none.
  ''' </summary>
  Public Function ET_BufferPolygon(ByVal pPolygon As IPolygon4, ByVal dDistance As Double, ByVal iPrecision As Integer) As IPolygon4
    Try
      Dim pResult As IGeometry = CType(pPolygon, ITopologicalOperator).Buffer(dDistance)
      If pResult Is Nothing OrElse pResult.IsEmpty Then Return Nothing
      Return CType(pResult, IPolygon4)
    Catch
      Return Nothing
    End Try
  End Function

End Module
End Namespace
