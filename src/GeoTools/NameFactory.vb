Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessing
Imports AlviLor

Namespace GeoTools
Module NameFactory

    ''' <summary>
    ''' The name object of geoprocessing tool number iTool (28 point to polyline, 29 point to
    ''' polygon, 36 measure points, 60 batch drop ZM, 94 split polylines), named as the tool names
    ''' itself. Nothing for any other number.
    ''' </summary>
    Public Function CreateFunctionName(ByVal iTool As Integer) As IName
        Dim pFunction As IGPFunction
        Select Case iTool
            Case 28 : pFunction = New ET_GPPointToPolylineZM()
            Case 29 : pFunction = New ET_GPPointToPolygonZM()
            Case 36 : pFunction = New ET_GPMeasurePoints()
            Case 60 : pFunction = New ET_GPBatchDropZM()
            Case 94 : pFunction = New ET_GPSplitPolylinesBasic()
            Case Else : Return Nothing
        End Select
        Dim pName As New GPFunctionName()
        pName.Name = pFunction.Name
        Return pName
    End Function

End Module
End Namespace
