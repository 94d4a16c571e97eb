' Stand-in for ESRI ArcObjects (ESRI.ArcGIS.ArcMapUI): the types and members that the add-in calls, not ArcObjects itself.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing

Namespace ESRI.ArcGIS.ArcMapUI

    Public Interface IMxApplication
    End Interface

    Public Interface IMxDocument
        ReadOnly Property FocusMap As ESRI.ArcGIS.Carto.IMap
    End Interface

    ''' <summary>An ArcMap document holding one map, its focus map.</summary>
    Partial Public Class MxDocument
        Implements IDocument, IMxDocument

        Private ReadOnly m_focusMap As IMap = New Map With {.Name = "Layers"}

        Public ReadOnly Property FocusMap As IMap Implements IMxDocument.FocusMap
            Get
                Return m_focusMap
            End Get
        End Property

    End Class

    Public Class MxDocumentClass
        Inherits MxDocument
    End Class

End Namespace
