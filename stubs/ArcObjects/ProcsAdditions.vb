' Stand-in for ESRI ArcObjects (ESRI.ArcGIS.Carto): IMap.ClearSelection, which the add-in's GeoTools call.
Namespace ESRI.ArcGIS.Carto

    Partial Public Interface IMap
        Sub ClearSelection()
    End Interface

    Partial Public Class Map

        ''' <summary>Clears the feature selection; the stand-in's maps hold no selection, so nothing is left to clear.</summary>
        Public Sub ClearSelection() Implements IMap.ClearSelection
        End Sub

    End Class

End Namespace
