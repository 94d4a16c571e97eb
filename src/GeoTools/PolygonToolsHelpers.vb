Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace GeoTools
Partial Module PolygonTools

  ''' <summary>The helper executable's name below the add-in folder.</summary>
  Friend Const c_etgwDir As String = "\EtgwHelper.exe"
  ''' <summary>Dataset id handed to the WTmoduleClass members.</summary>
  Friend Const c_ptDSID As String = "DSID"
  ''' <summary>Target of a result written under the output name.</summary>
  Friend Const c_pntFCOwner As String = "OUTPUT"
  ''' <summary>Target of an intermediate result that is joined with points before the output is written.</summary>
  Friend Const c_pntFeaturesFCOwner As String = "INTERMEDIATE"
  ''' <summary>Field that carries the source feature's OID into the outputs.</summary>
  Friend Const c_pFldID As String = "SRC_ID"
  ''' <summary>Field that numbers the built polygons.</summary>
  Friend Const c_POLY_FID As String = "POLY_FID"
  ''' <summary>Dialog titles.</summary>
  Friend Const c_asmTitle As String = "Polygon Tools"
  Friend Const c_ApName As String = "Polygon Tools"
  Friend Const c_pMsgErrCode As String = "The helper program ended with code "
  Friend Const c_pMsgTool002 As String = "The input could not be prepared for the helper program."
  Friend Const c_pMsgTotalError As String = "Unexpected error: "
  ''' <summary>Source type of ArcInfo coverages; ET_GetSourceType never returns it.</summary>
  Friend Const c_ET_ArcNode As String = "ArcNode"
  Friend Const c_ET_CleanGapsJoin As String = "CleanGapsJoin"

  ''' <summary>
  ''' Creates and shows a cancellable stepped progress dialog with the range 0 to lMax advanced by
  ''' lStep, owned by the application window. Returns True (go on).
  ''' </summary>
  Function ET_InitializeProgDialog(ByRef pProgressDialog As IProgressDialog2, ByRef pStepProgressor As IStepProgressor, _
                                   ByRef pTrackCancel As ITrackCancel, ByVal lMax As Integer, ByVal lStep As Integer, _
                                   ByVal sTitle As String, ByVal sDescription As String, ByVal bCancelEnabled As Boolean) As Boolean
    Dim pApp As IApplication = CType(AppState.MxApplication, IApplication)
    pTrackCancel = New CancelTracker
    pStepProgressor = New ProgressDialogFactory().Create(pTrackCancel, If(pApp Is Nothing, 0, pApp.hWnd))
    pStepProgressor.MinRange = 0
    pStepProgressor.MaxRange = lMax
    pStepProgressor.StepValue = Math.Max(lStep, 1)
    pStepProgressor.Position = 0
    pProgressDialog = CType(pStepProgressor, IProgressDialog2)
    pProgressDialog.CancelEnabled = bCancelEnabled
    pProgressDialog.Title = sTitle
    pProgressDialog.Description = sDescription
    pProgressDialog.ShowDialog()
    Return True
  End Function

  ''' <summary>Hides the dialog and lets go of the three objects; any of them may be Nothing. Returns True.</summary>
  Function ET_FinalizeProgDialog(ByRef pProgressDialog As IProgressDialog2, ByRef pStepProgressor As IStepProgressor, _
                                 ByRef pTrackCancel As ITrackCancel) As Boolean
    If pProgressDialog IsNot Nothing Then pProgressDialog.HideDialog()
    pProgressDialog = Nothing
    pStepProgressor = Nothing
    pTrackCancel = Nothing
    Return True
  End Function

  ''' <summary>True when two lines of the class share a stretch (their intersection has length).</summary>
  Function Check_For_Overlap(ByVal pFC As IFeatureClass, ByVal sTitle As String) As Boolean
    Dim pShapes As New List(Of IGeometry)
    Dim pCursor As IFeatureCursor = pFC.Search(Nothing, False)
    Dim pFeature As IFeature = pCursor.NextFeature
    Do Until pFeature Is Nothing
      If pFeature.Shape IsNot Nothing AndAlso Not pFeature.Shape.IsEmpty Then pShapes.Add(pFeature.ShapeCopy)
      pFeature = pCursor.NextFeature
    Loop
    For i = 0 To pShapes.Count - 2
      For j = i + 1 To pShapes.Count - 1
        If CType(pShapes(i), IRelationalOperator).Disjoint(pShapes(j)) Then Continue For
        Dim pCommon As IGeometry = CType(pShapes(i), ITopologicalOperator).Intersect(pShapes(j), esriGeometryDimension.esriGeometry1Dimension)
        If pCommon IsNot Nothing AndAlso Not pCommon.IsEmpty Then Return True
      Next
    Next
    Return False
  End Function

  ''' <summary>
  ''' Makes sField the first attribute field: every attribute field before it is deleted and added
  ''' again at the end with its values.
  ''' </summary>
  Sub FieldsReorder(ByVal pFC As IFeatureClass, ByVal sField As String)
    Dim iField As Integer = pFC.FindField(sField)
    If iField < 0 Then Return
    Dim pMove As New List(Of IField)
    For i = 0 To iField - 1
      Dim pField As IField = pFC.Fields.Field(i)
      If pField.Type <> esriFieldType.esriFieldTypeOID AndAlso pField.Type <> esriFieldType.esriFieldTypeGeometry Then pMove.Add(pField)
    Next
    For Each pField As IField In pMove
      Dim pValues As New Dictionary(Of Integer, Object)
      Dim iOld As Integer = pFC.FindField(pField.Name)
      Dim pCursor As IFeatureCursor = pFC.Search(Nothing, False)
      Dim pFeature As IFeature = pCursor.NextFeature
      Do Until pFeature Is Nothing
        pValues.Add(pFeature.OID, pFeature.Value(iOld))
        pFeature = pCursor.NextFeature
      Loop
      Dim pCopy As IField = CType(CType(pField, IClone).Clone(), IField)
      pFC.DeleteField(pField)
      pFC.AddField(pCopy)
      Dim iNew As Integer = pFC.FindField(pCopy.Name)
      For Each kv In pValues
        pFeature = pFC.GetFeature(kv.Key)
        pFeature.Value(iNew) = kv.Value
        pFeature.Store()
      Next
    Next
  End Sub

End Module
End Namespace
