' Stand-in for ESRI ArcObjects: namespaces that the add-in imports but takes no type from.
Namespace ESRI.ArcGIS.Catalog
    ''' <summary>
    ''' An empty class that ArcObjects itself lacks; it only gives this namespace a type.
    ''' </summary>
    Public Class NamespacePlaceholder
    End Class
End Namespace
Namespace ESRI.ArcGIS.CatalogUI
    Public Class NamespacePlaceholder
    End Class
End Namespace
Namespace ESRI.ArcGIS.DataSourcesGDB
    Public Class NamespacePlaceholder
    End Class
End Namespace
Namespace ESRI.ArcGIS.Display
    Public Class NamespacePlaceholder
    End Class
End Namespace
Namespace ESRI.ArcGIS.Geoprocessor
    Public Class NamespacePlaceholder
    End Class
End Namespace
Namespace ESRI.ArcGIS.DataManagementTools
    Public Class NamespacePlaceholder
    End Class
End Namespace
Namespace ESRI.ArcGIS.AnalysisTools
    Public Class NamespacePlaceholder
    End Class
End Namespace
