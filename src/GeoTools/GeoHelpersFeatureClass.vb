Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace GeoTools
Partial Module GeoHelpers

    ''' <summary>
    ''' Releases a COM reference. Nothing, objects that are not COM objects and a second release
    ''' are accepted without error, as every caller runs this in Finally.
    ''' </summary>
    Public Sub ET_ReleaseCOMObject(ByVal oComObject As Object)
        Try
            If oComObject IsNot Nothing AndAlso Marshal.IsComObject(oComObject) Then Marshal.ReleaseComObject(oComObject)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Extra detail for an error text: the kind of the current error and where it was raised, ""
    ''' when there is none. Never throws.
    ''' </summary>
    Public Function GetErrorInfo() As String
        Try
            Dim ex As Exception = Err.GetException()
            If ex Is Nothing Then Return ""
            Return " (" & ex.GetType().Name & If(ex.TargetSite Is Nothing, "", " in " & ex.TargetSite.Name) & ")"
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>Whether the class's shape field has Z values.</summary>
    Public Function IsZAware(ByVal pFC As IFeatureClass) As Boolean
        Dim pDef As IGeometryDef = ShapeGeometryDef(pFC)
        Return pDef IsNot Nothing AndAlso pDef.HasZ
    End Function

    ''' <summary>Whether the class's shape field has M values.</summary>
    Public Function IsMAware(ByVal pFC As IFeatureClass) As Boolean
        Dim pDef As IGeometryDef = ShapeGeometryDef(pFC)
        Return pDef IsNot Nothing AndAlso pDef.HasM
    End Function

    ''' <summary>The geometry definition of the class's shape field, Nothing without a class.</summary>
    Private Function ShapeGeometryDef(ByVal pFC As IFeatureClass) As IGeometryDef
        If pFC Is Nothing Then Return Nothing
        Dim iShape As Integer = pFC.FindField(pFC.ShapeFieldName)
        If iShape < 0 Then Return Nothing
        Return pFC.Fields.Field(iShape).GeometryDef
    End Function

    ''' <summary>
    ''' The XY tolerance of the class's spatial reference; 0.001 when it has none.
    ''' </summary>
    Public Function GetXYTolerance(ByVal pFC As IFeatureClass) As Double
        Dim pTolerance As ISpatialReferenceTolerance = TryCast(CType(pFC, IGeoDataset).SpatialReference, ISpatialReferenceTolerance)
        If pTolerance Is Nothing Then Return 0.001
        Return pTolerance.XYTolerance
    End Function

    ''' <summary>
    ''' True when the two references are the same coordinate system (ET_CompareSrefs), or either
    ''' is missing.
    ''' </summary>
    Public Function IsSameSpatialReference(ByVal pSref1 As ISpatialReference, ByVal pSref2 As ISpatialReference) As Boolean
        Dim bCanProject As Boolean
        Return ET_CompareSrefs(pSref1, pSref2, bCanProject)
    End Function

End Module
End Namespace
