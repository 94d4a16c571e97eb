' Stand-in for ESRI ArcObjects (ESRI.ArcGIS.Carto): the types and members that the add-in calls, not ArcObjects itself.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing

Namespace ESRI.ArcGIS.Carto

    Public Interface ILayer
        ReadOnly Property Name As String
    End Interface

    Public Interface IEnumLayer
        Sub Reset()
        Function [Next]() As ILayer
    End Interface

    Public Interface IMap
        ReadOnly Property Layers(Optional uid As ESRI.ArcGIS.esriSystem.UID = Nothing, Optional recursive As Boolean = False) As IEnumLayer
    End Interface

    Public Interface ITinLayer
    End Interface

End Namespace
