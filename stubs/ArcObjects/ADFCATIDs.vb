' Stand-in for ESRI ArcObjects (ESRI.ArcGIS.ADF.CATIDs): the types and members that the add-in calls, not ArcObjects itself.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing

Namespace ESRI.ArcGIS.ADF.CATIDs

    Public NotInheritable Class MxCommands
      Public Shared Sub Register(regKey As String)
      End Sub
      Public Shared Sub Unregister(regKey As String)
      End Sub
    End Class

    Public NotInheritable Class MxCommandBars
      Public Shared Sub Register(regKey As String)
      End Sub
      Public Shared Sub Unregister(regKey As String)
      End Sub
    End Class

End Namespace
