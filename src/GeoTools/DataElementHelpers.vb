Imports ESRI.ArcGIS.esriSystem

Namespace GeoTools
Module DataElementHelpers
  ''' <summary>
  ''' Refreshes sFolder in the catalog, then builds a data element for pName. Returns a clone of
  ''' that element, or Nothing if any step throws.
  ''' </summary>
  Public Function ET_GPMakeDataElement(ByVal pName As IName, _
  ByVal sFolder As String) As ESRI.ArcGIS.Geodatabase.IDataElement
    Try
      ET_RefreshCatalog(sFolder)

      Dim pGPUtil As ESRI.ArcGIS.Geoprocessing.IGPUtilities = New ESRI.ArcGIS.Geoprocessing.GPUtilitiesClass
      Dim pDEUtil As ESRI.ArcGIS.Geoprocessing.IDEUtilities = New ESRI.ArcGIS.Geoprocessing.DEUtilitiesClass
      pDEUtil.RefreshCatalogParent = True
      ' make a data element
      Dim pDEdata As ESRI.ArcGIS.Geodatabase.IDataElement
      pDEdata = pGPUtil.MakeDataElementFromNameObject(pName)

      ' The caller receives the clone, not the element returned by MakeDataElementFromNameObject.
      Dim pDEClone As IClone = pDEdata
      Dim pDataElement As ESRI.ArcGIS.Geodatabase.IDataElement = pDEClone.Clone

      ET_GPMakeDataElement = pDataElement


    Catch
      ET_GPMakeDataElement = Nothing
    End Try
  End Function

  ''' <summary>
  ''' Treats sPath as a workspace data element when refreshing. Every failure is swallowed, so
  ''' callers get no signal.
  ''' </summary>
  Public Sub ET_RefreshCatalog(ByVal sPath As String)
    Try
      Dim pDEUtil As ESRI.ArcGIS.Geoprocessing.IDEUtilities = New ESRI.ArcGIS.Geoprocessing.DEUtilitiesClass
      Dim pDEBrowseOptions As ESRI.ArcGIS.Geodatabase.IDEBrowseOptions = New ESRI.ArcGIS.Geodatabase.DEBrowseOptionsClass
      Dim pDETypeCLSID As ESRI.ArcGIS.Geodatabase.IGPDataType = New ESRI.ArcGIS.Geodatabase.DEWorkspaceTypeClass
      Dim pDataElement As ESRI.ArcGIS.Geodatabase.IDataElement = pDEUtil.MakeDataElement(sPath, pDEBrowseOptions, pDETypeCLSID)
      pDEUtil.RefreshCatalog(pDataElement)
    Catch
    End Try
  End Sub

End Module
End Namespace
