' Stand-in for ESRI ArcObjects (ESRI.ArcGIS.SystemUI): the types and members that the add-in calls, not ArcObjects itself.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing

Namespace ESRI.ArcGIS.SystemUI

    Public Enum esriCmdBarType
        esriCmdBarTypeToolbar = 0
        esriCmdBarTypeMenu = 1
        esriCmdBarTypeShortcutMenu = 2
    End Enum

    Public Interface ICompletionNotify
    End Interface

    Public Interface IToolControl
        ReadOnly Property hWnd As Integer
        Function OnDrop(barType As esriCmdBarType) As Boolean
        Sub OnFocus(complete As ICompletionNotify)
    End Interface

End Namespace
