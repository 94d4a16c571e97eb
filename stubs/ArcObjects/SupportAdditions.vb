' Stand-in for ESRI ArcObjects: the few members the add-in's support code calls that the other
' stand-in files leave out (the XY tolerance of a spatial reference, a geoprocessing function's
' name object), not ArcObjects itself.
Namespace ESRI.ArcGIS.Geometry

    Public Interface ISpatialReferenceTolerance
        ReadOnly Property XYTolerance As Double
    End Interface

    ''' <summary>ArcGIS's default XY tolerances: 0.001 units, or its equivalent in degrees.</summary>
    Partial Friend MustInherit Class CoordinateSystemBase
        Implements ISpatialReferenceTolerance

        Public ReadOnly Property XYTolerance As Double Implements ISpatialReferenceTolerance.XYTolerance
            Get
                If TypeOf Me Is IGeographicCoordinateSystem2 Then Return 0.0000000089831528411952
                Return 0.001
            End Get
        End Property
    End Class

End Namespace

Namespace ESRI.ArcGIS.Geoprocessing

    Public Interface IGPName
        Property Name As String
    End Interface

    ''' <summary>The name object of a geoprocessing function (IGPFunction.FullName).</summary>
    Public Class GPFunctionName
        Implements IGPName, ESRI.ArcGIS.esriSystem.IName

        Public Property Name As String Implements IGPName.Name
    End Class

End Namespace
