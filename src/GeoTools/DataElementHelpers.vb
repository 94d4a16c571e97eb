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

  ''' <summary>
  ''' Spatial join of pJoinFC onto pTargetFC, written to sOutFName: the target's shapes and
  ''' attributes followed by the join class's attributes (a clashing name gets "_1"). A join
  ''' feature matches when it lies within dSearchTol of the target feature (0: they touch or
  ''' intersect); the nearest match comes first, and with sMatchOption CLOSEST only the nearest is
  ''' kept. sOperation JOIN_ONE_TO_MANY writes a row per match, otherwise (JOIN_ONE_TO_ONE) a row
  ''' with the first match. sJoinType KEEP_COMMON drops targets without a match; otherwise (KEEP_ALL)
  ''' they are kept with empty join attributes. Nothing after a message when the output cannot be made.
  ''' </summary>
  Public Function SpatialJoinFeatureClasses(ByVal pTargetFC As ESRI.ArcGIS.Geodatabase.IFeatureClass, _
                                            ByVal pJoinFC As ESRI.ArcGIS.Geodatabase.IFeatureClass, ByVal sOutFName As String, _
                                            ByVal sMatchOption As String, ByVal sJoinType As String, ByVal dSearchTol As Double, _
                                            ByVal sOperation As String) As ESRI.ArcGIS.Geodatabase.IFeatureClass
    Dim pFields As List(Of ESRI.ArcGIS.Geodatabase.IField) = GeoWizardsInterop.ETGW_CoreClass.AttributeFields(pTargetFC, "")
    Dim pNames As New HashSet(Of String)(pFields.Select(Function(f) f.Name), StringComparer.OrdinalIgnoreCase)
    ' Output name of each join field, by its name in the join class.
    Dim dicJoinNames As New Dictionary(Of String, String)
    For Each pField In GeoWizardsInterop.ETGW_CoreClass.AttributeFields(pJoinFC, "")
      Dim sName As String = pField.Name
      If pNames.Contains(sName) Then sName = Left(sName, 8) & "_1"
      dicJoinNames.Add(pField.Name, sName)
      pNames.Add(sName)
      CType(pField, ESRI.ArcGIS.Geodatabase.IFieldEdit).Name_2 = sName
      pFields.Add(pField)
    Next
    Dim sError As String = ""
    Dim pOutFC = GeoWizardsInterop.ETGW_CoreClass.CreateOutput(sOutFName, pTargetFC.ShapeType, GeoHelpers.IsZAware(pTargetFC), _
                                                               GeoHelpers.IsMAware(pTargetFC), GeoWizardsInterop.ETGW_CoreClass.SpatialReferenceOf(pTargetFC), pFields, sError)
    If pOutFC Is Nothing Then
      InputDialogs.ShowMessage(sError, "Spatial Join", False)
      Return Nothing
    End If
    Dim pJoinFeatures = GeoWizardsInterop.ETGW_CoreClass.GroupFeatures(pJoinFC, -1)(0)
    Dim pInsert = pOutFC.Insert(True)
    For Each pTarget In GeoWizardsInterop.ETGW_CoreClass.GroupFeatures(pTargetFC, -1)(0)
      Dim pProximity = CType(pTarget.Shape, ESRI.ArcGIS.Geometry.IProximityOperator)
      Dim pMatches = pJoinFeatures.Select(Function(f) New With {.Feature = f, .Distance = pProximity.ReturnDistance(f.Shape)}) _
                                  .Where(Function(m) m.Distance <= dSearchTol).OrderBy(Function(m) m.Distance).Select(Function(m) m.Feature).ToList()
      If pMatches.Count > 1 AndAlso (UCase(sMatchOption) = "CLOSEST" OrElse UCase(sOperation) <> "JOIN_ONE_TO_MANY") Then pMatches.RemoveRange(1, pMatches.Count - 1)
      If pMatches.Count = 0 AndAlso UCase(sJoinType) <> "KEEP_COMMON" Then pMatches.Add(Nothing)
      For Each pMatch In pMatches
        Dim dicValues As New Dictionary(Of String, Object)
        For Each kv In dicJoinNames
          dicValues(kv.Value) = If(pMatch Is Nothing, DBNull.Value, pMatch.Value(pJoinFC.FindField(kv.Key)))
        Next
        GeoWizardsInterop.ETGW_CoreClass.WriteFeature(pInsert, pOutFC, pTarget.ShapeCopy, pTarget, dicValues)
      Next
    Next
    pInsert.Flush()
    Return pOutFC
  End Function

End Module
End Namespace
