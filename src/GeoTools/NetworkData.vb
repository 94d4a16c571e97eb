' Declares plain value structures for network points, routes, chosen facilities, network field
' names and a rectangle. They hold no logic, so any behaviour comes from the code that fills them.
Namespace GeoTools
    Friend Module NetworkData

        ''' <summary>
        ''' As a Structure, each assignment copies all eight fields, including Name.
        ''' </summary>
        Public Structure ETNPoint
            Public X As Double
            Public Y As Double
            Public Z As Double
            Public M As Double
            Public Name As String
            Public Index As Integer
            Public OID As Integer
            Public CutOff As Double
        End Structure

        Public Structure ETNRoute
            ''' <summary>
            ''' The IPolyline is a reference, so copying a route copies the reference, not the
            ''' geometry.
            ''' </summary>
            Public Polyline As ESRI.ArcGIS.Geometry.IPolyline
            Public Directions As String
            Public Result As Boolean
            Public FromNode As ETNPoint
            Public ToNode As ETNPoint
            Public Cost As Double
        End Structure

        Public Structure SelectedFacility
            Public X As Double
            Public Y As Double
            ''' <summary>
            ''' OID is Long here but Integer in ETNPoint, so moving a value from this field to that
            ''' one narrows it.
            ''' </summary>
            Public OID As Long
            Public NumCust As Integer
            Public MaxDist As Double
            Public TotDist As Double
            Public Name As String
            Public [Type] As String
        End Structure

        ''' <summary>
        ''' Each member holds a field name as a string.
        ''' </summary>
        Public Structure NetParams
            Public sNameField As String
            Public sDirectionField As String
            Public sFromLevelField As String
            Public sToLevelField As String
            Public sFTCostField As String
            Public sTFCostField As String
        End Structure

        ''' <summary>
        ''' The edges are in Left, Top, Right, Bottom order, and VB lays out structure fields in
        ''' declaration order by default.
        ''' </summary>
        Public Structure RECT
            Public Left As Integer
            Public Top As Integer
            Public Right As Integer
            Public Bottom As Integer
        End Structure

    End Module
End Namespace
