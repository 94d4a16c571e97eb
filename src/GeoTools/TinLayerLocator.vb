' Looks up layers of the focus map in the ArcMap document held by AppState.MxApplication. Both
' functions enumerate the map's layers through a UID filter, recursing into group layers, and test
' each layer in turn. ET_GetTinLayer returns the first TIN layer with a given name.
' FeatureLayerByType collects the names of feature layers of a chosen geometry. Any failure while
' reading the map gives Nothing instead of an exception.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework

Namespace GeoTools
Module TinLayerLocator

    ''' <summary>
    ''' The name must match exactly, and the first match in enumeration order is returned, so a
    ''' later layer with a duplicate name is never found. Nothing is returned when no layer matches.
    ''' The map and document references are released on every exit.
    ''' </summary>
    Public Function ET_GetTinLayer(ByVal sTLName As String) As ITinLayer
        Dim pEnumLayer As IEnumLayer
        Dim pLayer As ILayer
        Dim pMap As IMap = Nothing
        Dim pMxDoc As IMxDocument = Nothing
        Dim pTinLayer As ITinLayer = Nothing
        Dim pUID As UID = Nothing
        Dim pApp As IApplication

        Try
            pApp = CType(AppState.MxApplication, IApplication)
            pMxDoc = CType(pApp.Document, IMxDocument)
            pMap = pMxDoc.FocusMap
            pUID = New UIDClass()
            pUID.Value = EmbeddedResources.GetString(62236)
            pEnumLayer = pMap.Layers(pUID, True)
            pEnumLayer.Reset()
            pLayer = pEnumLayer.Next()
            Do While Not pLayer Is Nothing
                If TypeOf pLayer Is ITinLayer Then
                    If pLayer.Name = sTLName Then
                        pTinLayer = CType(pLayer, ITinLayer)
                        Return pTinLayer
                    End If
                End If
                pLayer = pEnumLayer.Next()
            Loop
            Return Nothing
        Catch ex As Exception
            Return Nothing
        Finally
            GeoHelpers.ET_ReleaseCOMObject(pMxDoc)
            GeoHelpers.ET_ReleaseCOMObject(pMap)
        End Try
    End Function

    ''' <summary>
    ''' The names of the focus map's feature layers whose geometry matches sFilter: a filter that
    ''' names a geometry word (Multipoint, Polygon, Polyline, Point; "Point" does not match
    ''' "Multipoint") takes that type, an empty or other filter takes every feature layer. Nothing
    ''' when the map cannot be read.
    ''' </summary>
    Public Function FeatureLayerByType(ByVal sFilter As String) As Collection
        Dim geometryType As ESRI.ArcGIS.Geometry.esriGeometryType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryAny
        ' Order matters because the first match wins and "Point" is a substring of "Multipoint",
        ' so Multipoint must be tested before Point. Case is ignored. Example: the filter
        ' "multipoint layers" gives esriGeometryMultipoint, and "Polygon" gives
        ' esriGeometryPolygon.
        Dim sWords As String() = {"Multipoint", "Polygon", "Polyline", "Point"}
        Dim types As ESRI.ArcGIS.Geometry.esriGeometryType() = {ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryMultipoint, ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon, _
                                           ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline, ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint}
        For i As Integer = 0 To sWords.Length - 1
            If InStr(sFilter, sWords(i), CompareMethod.Text) > 0 Then
                geometryType = types(i)
                Exit For
            End If
        Next
        Try
            Dim pMap As IMap = CType(CType(AppState.MxApplication, IApplication).Document, IMxDocument).FocusMap
            Dim pUID As New UIDClass()
            pUID.Value = "{40A9E885-5533-11d0-98BE-00805F7CED21}" ' IFeatureLayer
            Dim pEnumLayer As IEnumLayer = pMap.Layers(pUID, True)
            Dim layerNames As New Collection
            pEnumLayer.Reset()
            Dim pLayer As ILayer = pEnumLayer.Next()
            Do While pLayer IsNot Nothing
                Dim pFeatureLayer As IFeatureLayer = TryCast(pLayer, IFeatureLayer)
                ' A layer whose data source is missing has no feature class, so it is skipped
                ' instead of throwing on ShapeType.
                If pFeatureLayer IsNot Nothing AndAlso pFeatureLayer.FeatureClass IsNot Nothing Then
                    ' Collection.Add without a key keeps duplicates, so two layers with the same
                    ' name appear twice.
                    If geometryType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryAny OrElse pFeatureLayer.FeatureClass.ShapeType = geometryType Then layerNames.Add(pLayer.Name)
                End If
                pLayer = pEnumLayer.Next()
            Loop
            Return layerNames
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

End Module
End Namespace
