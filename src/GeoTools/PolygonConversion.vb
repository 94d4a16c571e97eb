' Takes ArcObjects polygons apart into simpler geometries and measures distances between
' geometries. One routine splits a single-part polygon into its exterior ring and its holes.
' Another turns each ring of a polygon into its own polygon inside a geometry bag. A third
' flattens the polygon boundary into one polyline. The two conversions copy Z and M awareness from
' the input only when bKeepZ is True. On failure, the ring split and the polyline conversion show
' a message and return Nothing; the other two routines fail silently with Nothing or False.
Imports ESRI.ArcGIS.Geometry

Namespace GeoTools
Module PolygonConversion

    Public Function Polygon2Rings(ByVal pPolygon As IPolygon4, ByRef intlist As System.Collections.Generic.List(Of IRing)) As ESRI.ArcGIS.Geometry.IRing
        Try
            ' A polygon with more than one exterior ring returns Nothing at once and leaves
            ' intlist untouched.
            If pPolygon.ExteriorRingCount > 1 Then
                Return Nothing
            End If
            ' export only exterior rings
            Dim pExRingBag = pPolygon.ExteriorRingBag
            Dim pExGeomColl As IGeometryCollection = pExRingBag
            Dim pExRing As IRing = pExGeomColl.Geometry(0)
            Dim lHoleCount As Integer = pPolygon.InteriorRingCount(pExRing)

            ' Both branches return the same exterior ring; the hole count only decides whether
            ' intlist grows.
            If lHoleCount > 0 Then
                ' we have holes in the ring
                Dim pIringBag = pPolygon.InteriorRingBag(pExRing)
                Dim pIRingGeomColl As IGeometryCollection = pIringBag
                Dim ix As Integer
                For ix = 0 To pIRingGeomColl.GeometryCount - 1
                    ' Holes are appended to the caller's intlist, which must already exist, and
                    ' earlier entries are kept, so reusing one list across calls accumulates holes
                    ' from several polygons.
                    intlist.Add(pIRingGeomColl.Geometry(ix))
                Next ix
                Return pExRing
            Else
                Return pExRing
            End If

        Catch ex As Exception
            InputDialogs.ShowMessage(Err.Description, "Polygon2Rings", False)
            Polygon2Rings = Nothing
        End Try

    End Function

  Public Function ET_GetDistHandle(ByVal pGeom1 As ESRI.ArcGIS.Geometry.IGeometry, _
  ByVal pGeom2 As ESRI.ArcGIS.Geometry.IGeometry, ByRef dDist As Double) As Boolean
    Try
      ' returns the distance between 2 geometries (points will also work)
      Dim pProxOp As IProximityOperator = pGeom1
      ' The distance comes back through ByRef dDist; the Boolean only reports whether the cast and
      ' the call succeeded, and on failure dDist keeps whatever value it had before.
      dDist = pProxOp.ReturnDistance(pGeom2)
      ET_GetDistHandle = True
    Catch
      ET_GetDistHandle = False
    End Try
  End Function


    Public Function ET_PolygonsFromPolygonRings(ByVal pPolygon As IPolygon, Optional ByVal bKeepZ As Boolean = True) As IGeometryCollection

        ' converts rings in a polygon to polygons
        ' check for Z geometries
        Dim pPolygonColl As IGeometryCollection = Nothing
        Try
            Dim bHasZ As Boolean
            Dim bHasM As Boolean
            ' Z and M awareness are copied from the input only when bKeepZ is True, so passing
            ' False gives plain 2D polygons even for Z-aware input.
            If bKeepZ = True Then
                Dim pZA As IZAware = pPolygon
                If pZA.ZAware = True Then bHasZ = True Else bHasZ = False
                Dim pMA As IMAware = pPolygon
                If pMA.MAware = True Then bHasM = True Else bHasM = False
            Else
                bHasZ = False
                bHasM = False
            End If

            Dim pGeomColl As IGeometryCollection = pPolygon
            ' loop through all the rings, create a polygon for every ring and add it to the polygon collection
            If pGeomColl IsNot Nothing Then
                If pGeomColl.GeometryCount > 0 Then
                    ' The bag is only created when the polygon has parts, so an empty polygon
                    ' yields Nothing rather than an empty bag.
                    pPolygonColl = New GeometryBag
                    Dim i As Integer
                    For i = 0 To pGeomColl.GeometryCount - 1
                        ' Holes are not paired with their exterior ring; every ring, exterior or
                        ' interior, becomes a separate polygon in part order.
                        If pGeomColl.Geometry(i).GeometryType = esriGeometryType.esriGeometryRing Then
                            Dim pPoly As IGeometryCollection = New Polygon

                            ' Awareness is set before the ring is added so its Z and M values
                            ' carry into the new polygon.
                            If bHasZ = True Then
                                Dim pPZa As IZAware = pPoly
                                pPZa.ZAware = True
                            End If
                            If bHasM = True Then
                                Dim pPMa As IMAware = pPoly
                                pPMa.MAware = True
                            End If
                            pPoly.AddGeometry(pGeomColl.Geometry(i))
                            pPolygonColl.AddGeometry(pPoly)
                        End If
                    Next i
                End If
            End If
            Return pPolygonColl
        Catch
            Return Nothing
        End Try
    End Function

    Public Function ET_PolylineFromPolygonKeepZ(ByVal pPolygon As IPolygon, Optional ByVal bKeepZ As Boolean = True) As IPolyline

        Try
            Dim bHasZ As Boolean
            Dim bHasM As Boolean

            If bKeepZ = True Then
                Dim pZA As IZAware = pPolygon
                If pZA.ZAware = True Then bHasZ = True Else bHasZ = False
                Dim pMA As IMAware = pPolygon
                If pMA.MAware = True Then bHasM = True Else bHasM = False
            Else
                bHasZ = False
                bHasM = False
            End If

            ' Segments are read flat across all rings, so the segments of every ring are appended
            ' in ring order into the single output polyline.
            Dim pGeomColl As ISegmentCollection = pPolygon
            Dim pPolyline As ISegmentCollection = New Polyline
            If bHasZ = True Then
                Dim pPZa As IZAware = pPolyline
                pPZa.ZAware = True
            End If
            If bHasM = True Then
                Dim pPMa As IMAware = pPolyline
                pPMa.MAware = True
            End If
            Dim i As Integer
            For i = 0 To pGeomColl.SegmentCount - 1
                Dim pSeg As ISegment = pGeomColl.Segment(i)
                ' Empty segments are skipped rather than copied.
                If pSeg.IsEmpty = False Then pPolyline.AddSegment(pSeg)
            Next

            ET_PolylineFromPolygonKeepZ = pPolyline
        Catch
            InputDialogs.ShowMessage(Err.Description & sCR, "PolylineFromPolygonKeepZ", False)
            ET_PolylineFromPolygonKeepZ = Nothing
        End Try
    End Function
End Module
End Namespace
