' Stand-in for ESRI ArcObjects: hands the stand-in's geometries and spatial references on to
' NetTopologySuite and back. Coordinates travel as NTS coordinates carrying Z and M (NaN where absent).
Namespace ESRI.ArcGIS.Geometry

    Friend Module NtsBridge

        ''' <summary>The NetTopologySuite geometry of a stand-in geometry (Nothing for Nothing).</summary>
        Friend Function ToNts(shape As IGeometry) As NetTopologySuite.Geometries.Geometry
            Throw New NotImplementedException()
        End Function

        ''' <summary>A new stand-in geometry (Point, Multipoint, Polyline or Polygon) from a NetTopologySuite geometry.</summary>
        Friend Function FromNts(geometry As NetTopologySuite.Geometries.Geometry, zAware As Boolean, mAware As Boolean) As IGeometry
            Throw New NotImplementedException()
        End Function

        ''' <summary>A spatial reference from the WKT of a .prj file (an unknown coordinate system for "" or Nothing).</summary>
        Friend Function SpatialReferenceFromWkt(wkt As String) As ISpatialReference
            Throw New NotImplementedException()
        End Function

        ''' <summary>The WKT that was read for a spatial reference ("" when unknown).</summary>
        Friend Function SpatialReferenceToWkt(reference As ISpatialReference) As String
            Throw New NotImplementedException()
        End Function

    End Module

End Namespace
