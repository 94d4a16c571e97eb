' Stand-in for ESRI ArcObjects (ESRI.ArcGIS.esriSystem): the types and members that the add-in calls, not ArcObjects itself.
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing

Namespace ESRI.ArcGIS.esriSystem

    Public Interface IArray
        ReadOnly Property Count As Integer
        ReadOnly Property Element(index As Integer) As Object
        Sub Add(unk As Object)
    End Interface

    Public Interface IUID
        WriteOnly Property Value As Object
        Sub Generate()
    End Interface

    Public Interface IName
    End Interface

    Public Interface IClone
        Function Clone() As IClone
    End Interface

    Public Interface ITrackCancel
        Function [Continue]() As Boolean
    End Interface

    Public Interface IStepProgressor
        WriteOnly Property Message As String
        Sub [Step]()
    End Interface

    Partial Public Class Array
        Implements Global.ESRI.ArcGIS.esriSystem.IArray

        Public ReadOnly Property Count As Integer Implements Global.ESRI.ArcGIS.esriSystem.IArray.Count
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public ReadOnly Property Element(index As Integer) As Object Implements Global.ESRI.ArcGIS.esriSystem.IArray.Element
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public Sub Add(unk As Object) Implements Global.ESRI.ArcGIS.esriSystem.IArray.Add
            Throw New NotImplementedException()
        End Sub

    End Class

    Public Class ArrayClass
        Inherits Array
    End Class

    Partial Public Class UID
        Implements Global.ESRI.ArcGIS.esriSystem.IUID

        Public WriteOnly Property Value As Object Implements Global.ESRI.ArcGIS.esriSystem.IUID.Value
            Set(value As Object)
                Throw New NotImplementedException()
            End Set
        End Property

        Public Sub Generate() Implements Global.ESRI.ArcGIS.esriSystem.IUID.Generate
            Throw New NotImplementedException()
        End Sub

    End Class

    Public Class UIDClass
        Inherits UID
    End Class

End Namespace
