Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace GeoTools
Partial Module AllocationTools

  ''' <summary>
  ''' Inserts one link row: the shape, and each value at its field index (an index of -1 is
  ''' skipped). True when the row was inserted.
  ''' </summary>
  Public Function InsertLinkFeature(ByVal pCursor As IFeatureCursor, ByVal pBuffer As IFeatureBuffer, ByVal pShape As IGeometry, _
                                    ByVal lFacilityID As Integer, ByVal lCustomerID As Integer, ByVal iFacilityIDField As Integer, _
                                    ByVal iCustomerIDField As Integer, ByVal sFacilityName As String, ByVal sCustomerName As String, _
                                    ByVal dCost As Double, ByVal iFacilityNameField As Integer, ByVal iCustomerNameField As Integer, _
                                    ByVal iCostField As Integer) As Boolean
    pBuffer.Shape = pShape
    If iFacilityIDField >= 0 Then pBuffer.Value(iFacilityIDField) = lFacilityID
    If iCustomerIDField >= 0 Then pBuffer.Value(iCustomerIDField) = lCustomerID
    If iFacilityNameField >= 0 Then pBuffer.Value(iFacilityNameField) = sFacilityName
    If iCustomerNameField >= 0 Then pBuffer.Value(iCustomerNameField) = sCustomerName
    If iCostField >= 0 Then pBuffer.Value(iCostField) = dCost
    pCursor.InsertFeature(pBuffer)
    Return True
  End Function

End Module
End Namespace
