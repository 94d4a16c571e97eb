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
        Sub RemoveAll()
    End Interface

    Public Interface IUID
        Property Value As Object
        Sub Generate()
    End Interface

    Public Interface IName
    End Interface

    Public Interface IClone
        Function Clone() As IClone
    End Interface

    Public Interface ITrackCancel
        Function [Continue]() As Boolean
        Sub Cancel()
        Sub Reset()
    End Interface

    Public Interface IStepProgressor
        WriteOnly Property Message As String
        Sub [Step]()
    End Interface

    ''' <summary>An ordered list of objects.</summary>
    Partial Public Class Array
        Implements Global.ESRI.ArcGIS.esriSystem.IArray

        Private ReadOnly items As New List(Of Object)

        Public ReadOnly Property Count As Integer Implements Global.ESRI.ArcGIS.esriSystem.IArray.Count
            Get
                Return items.Count
            End Get
        End Property

        Public ReadOnly Property Element(index As Integer) As Object Implements Global.ESRI.ArcGIS.esriSystem.IArray.Element
            Get
                Return items(index)
            End Get
        End Property

        Public Sub Add(unk As Object) Implements Global.ESRI.ArcGIS.esriSystem.IArray.Add
            items.Add(unk)
        End Sub

        Public Sub RemoveAll() Implements Global.ESRI.ArcGIS.esriSystem.IArray.RemoveAll
            items.Clear()
        End Sub

    End Class

    Public Class ArrayClass
        Inherits Array
    End Class

    ''' <summary>A class or interface identifier: a GUID string "{...}" or a ProgId.</summary>
    Partial Public Class UID
        Implements Global.ESRI.ArcGIS.esriSystem.IUID

        Public Property Value As Object Implements Global.ESRI.ArcGIS.esriSystem.IUID.Value

        ''' <summary>Sets the value to a new GUID string.</summary>
        Public Sub Generate() Implements Global.ESRI.ArcGIS.esriSystem.IUID.Generate
            Value = Guid.NewGuid().ToString("B").ToUpperInvariant()
        End Sub

    End Class

    Public Class UIDClass
        Inherits UID
    End Class

    ''' <summary>Lets work go on until Cancel is called.</summary>
    Public Class CancelTracker
        Implements Global.ESRI.ArcGIS.esriSystem.ITrackCancel

        Private cancelled As Boolean

        ''' <summary>
        ''' Continue here only reports whether Cancel has been called since the last Reset. The
        ''' ArcObjects CancelTracker can also end work on a key press or a click and step an
        ''' attached progressor. This stub has none of that.
        ''' </summary>
        Public Function [Continue]() As Boolean Implements Global.ESRI.ArcGIS.esriSystem.ITrackCancel.Continue
            Return Not cancelled
        End Function

        Public Sub Cancel() Implements Global.ESRI.ArcGIS.esriSystem.ITrackCancel.Cancel
            cancelled = True
        End Sub

        Public Sub Reset() Implements Global.ESRI.ArcGIS.esriSystem.ITrackCancel.Reset
            cancelled = False
        End Sub

    End Class

    Public Class CancelTrackerClass
        Inherits CancelTracker
    End Class

End Namespace
