Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework

Namespace GeoTools
Module TinLayerLocator

    ''' <summary>
    ''' Returns the first ITinLayer in the focus map, group layers included, whose name equals
    ''' sTLName. A layer that is not found and any error both return Nothing. The map and document
    ''' references are released in Finally, also after a successful return.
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

End Module
End Namespace
