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
        Property Name As String
        Property Visible As Boolean
        ReadOnly Property Valid As Boolean
    End Interface

    Public Interface IFeatureLayer
        Property Name As String
        Property FeatureClass As IFeatureClass
    End Interface

    Public Interface IEnumLayer
        Sub Reset()
        Function [Next]() As ILayer
    End Interface

    Public Interface IMap
        ReadOnly Property Layers(Optional uid As ESRI.ArcGIS.esriSystem.UID = Nothing, Optional recursive As Boolean = False) As IEnumLayer
        ReadOnly Property LayerCount As Integer
        ReadOnly Property Layer(index As Integer) As ILayer
        Sub AddLayer(layer As ILayer)
        Property Name As String
    End Interface

    Public Interface ITinLayer
    End Interface

    ''' <summary>A map: an ordered list of layers, the last added on top (index 0).</summary>
    Partial Public Class Map
        Implements IMap

        Private ReadOnly m_layers As New List(Of ILayer)

        Public Property Name As String Implements IMap.Name

        ''' <summary>Every layer of the map; the stand-in's maps hold feature layers only, so the filter is not applied.</summary>
        Public ReadOnly Property Layers(Optional uid As UID = Nothing, Optional recursive As Boolean = False) As IEnumLayer Implements IMap.Layers
            Get
                Return New EnumLayer(m_layers.ToArray())
            End Get
        End Property

        Public ReadOnly Property LayerCount As Integer Implements IMap.LayerCount
            Get
                Return m_layers.Count
            End Get
        End Property

        Public ReadOnly Property Layer(index As Integer) As ILayer Implements IMap.Layer
            Get
                Return m_layers(index)
            End Get
        End Property

        Public Sub AddLayer(layer As ILayer) Implements IMap.AddLayer
            m_layers.Insert(0, layer)
        End Sub

    End Class

    Public Class MapClass
        Inherits Map
    End Class

    ''' <summary>A layer drawing a feature class; valid while it has one.</summary>
    Partial Public Class FeatureLayer
        Implements ILayer, IFeatureLayer

        Public Property Name As String = "" Implements ILayer.Name, IFeatureLayer.Name
        Public Property Visible As Boolean = True Implements ILayer.Visible
        Public Property FeatureClass As IFeatureClass Implements IFeatureLayer.FeatureClass

        Public ReadOnly Property Valid As Boolean Implements ILayer.Valid
            Get
                Return FeatureClass IsNot Nothing
            End Get
        End Property

    End Class

    Public Class FeatureLayerClass
        Inherits FeatureLayer
    End Class

    ''' <summary>Enumerates a fixed list of layers.</summary>
    Friend Class EnumLayer
        Implements IEnumLayer

        Private ReadOnly m_layers As ILayer()
        Private m_index As Integer

        Public Sub New(layers As ILayer())
            m_layers = layers
        End Sub

        Public Sub Reset() Implements IEnumLayer.Reset
            m_index = 0
        End Sub

        ''' <summary>The next layer, or Nothing after the last.</summary>
        Public Function [Next]() As ILayer Implements IEnumLayer.Next
            If m_index >= m_layers.Length Then Return Nothing
            m_index += 1
            Return m_layers(m_index - 1)
        End Function

    End Class

End Namespace
