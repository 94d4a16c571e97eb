Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports GeoTools

Namespace GeoWizardsInterop
Partial Public Class WGTEGeneralFRClass

    ''' <summary>
    ''' Spatial join of pJoinFC onto pTargetFC written to sOutName, with a progress dialog titled
    ''' sTitle while it runs: sMatchOption, dSearchTol and sOperation as in
    ''' DataElementHelpers.SpatialJoinFeatureClasses; bKeepAll keeps the targets without a match.
    ''' Nothing on failure, with the reason in sMessage.
    ''' </summary>
    Public Function ET_SpatialJoin2(ByVal pTargetFC As IFeatureClass, ByVal pJoinFC As IFeatureClass, ByVal sOutName As String, _
                                    ByVal sMatchOption As String, ByVal bKeepAll As Boolean, ByVal dSearchTol As Double, _
                                    ByRef sMessage As String, ByVal sTitle As String, ByVal sDescription As String, _
                                    ByVal sOperation As String) As IFeatureClass
        Dim pProg As IProgressDialog2 = Nothing
        Dim pStepPro As IStepProgressor = Nothing
        Dim pTrkCancel As ITrackCancel = Nothing
        Try
            PolygonTools.ET_InitializeProgDialog(pProg, pStepPro, pTrkCancel, 1, 1, sTitle, sDescription, False)
            Return DataElementHelpers.SpatialJoinFeatureClasses(pTargetFC, pJoinFC, sOutName, sMatchOption, _
                                                                If(bKeepAll, "KEEP_ALL", "KEEP_COMMON"), dSearchTol, sOperation)
        Catch ex As Exception
            sMessage = ex.Message
            Return Nothing
        Finally
            PolygonTools.ET_FinalizeProgDialog(pProg, pStepPro, pTrkCancel)
        End Try
    End Function

End Class
End Namespace
