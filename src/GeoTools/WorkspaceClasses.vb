Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports GeoWizardsInterop

Namespace GeoTools
Partial Module WorkspaceHelpers

  ''' <summary>Line break appended to error texts.</summary>
  Friend Const sCR As String = vbCrLf
  Friend Const sPATH_SEP_STR As String = "\"
  ''' <summary>Workspace kinds returned by ET_GetWSType.</summary>
  Friend Const sTYP_PERSONAL As String = "Personal Geodatabase"
  Friend Const sTYP_FILE As String = "File Geodatabase"
  Friend Const sTYP_SDE As String = "SDE"
  Friend Const sTYP_SHAPE As String = "Shapefile"

  ''' <summary>
  ''' Creates an empty feature class at sOutName with only the OID and shape fields, for the first
  ''' workspace kind of the callers (the attribute fields are added afterwards).
  ''' </summary>
  Public Function CreateEmptyFeatureClass(ByVal sOutName As String, ByVal sShapeField As String, ByVal sGeometryKeyword As String, _
                                          ByVal pSR As ISpatialReference, ByVal sConfigKeyword As String, ByVal bZ As Boolean, _
                                          ByVal bM As Boolean, ByVal pFields As IFields) As IFeatureClass
    Return NewEmptyClass(sOutName, sGeometryKeyword, pSR, bZ, bM)
  End Function

  ''' <summary>As CreateEmptyFeatureClass, for every other workspace kind.</summary>
  Public Function CreateEmptyFeatureClassOther(ByVal sOutName As String, ByVal sShapeField As String, ByVal sGeometryKeyword As String, _
                                               ByVal pSR As ISpatialReference, ByVal sConfigKeyword As String, ByVal bZ As Boolean, _
                                               ByVal bM As Boolean, ByVal pFields As IFields) As IFeatureClass
    Return NewEmptyClass(sOutName, sGeometryKeyword, pSR, bZ, bM)
  End Function

  ''' <summary>
  ''' The empty class of the geometry type named by the keyword (POINT, MULTIPOINT, POLYLINE,
  ''' POLYGON); an error for any other keyword or an output that cannot be made.
  ''' </summary>
  Private Function NewEmptyClass(ByVal sOutName As String, ByVal sGeometryKeyword As String, ByVal pSR As ISpatialReference, _
                                 ByVal bZ As Boolean, ByVal bM As Boolean) As IFeatureClass
    Dim geometryType As esriGeometryType = GeometryTypeOfKeyword(sGeometryKeyword)
    If geometryType = esriGeometryType.esriGeometryNull Then Throw New ArgumentException("Unknown geometry type '" & sGeometryKeyword & "'.")
    Dim sError As String = ""
    Dim pFC As IFeatureClass = ETGW_CoreClass.CreateOutput(sOutName, geometryType, bZ, bM, pSR, New List(Of IField), sError)
    If pFC Is Nothing Then Throw New IO.IOException(sError)
    Return pFC
  End Function

  ''' <summary>
  ''' Adds a field of the type named by the keyword (SHORT, LONG, FLOAT, DOUBLE, TEXT, DATE):
  ''' iPrecision is the length of a text field and the precision of a number, sAlias its alias when
  ''' given. An unknown type, an empty name or a failure adds nothing, silently.
  ''' </summary>
  Public Sub AddFieldToClass(ByVal pFC As IFeatureClass, ByVal sName As String, ByVal sTypeKeyword As String, ByVal iPrecision As Integer, _
                             ByVal iScale As Integer, ByVal sAlias As String, ByVal iLength As Integer)
    Dim fieldType As esriFieldType
    Select Case UCase(sTypeKeyword)
      Case "SHORT" : fieldType = esriFieldType.esriFieldTypeSmallInteger
      Case "LONG" : fieldType = esriFieldType.esriFieldTypeInteger
      Case "FLOAT" : fieldType = esriFieldType.esriFieldTypeSingle
      Case "DOUBLE" : fieldType = esriFieldType.esriFieldTypeDouble
      Case "TEXT" : fieldType = esriFieldType.esriFieldTypeString
      Case "DATE" : fieldType = esriFieldType.esriFieldTypeDate
      Case Else : Return
    End Select
    If sName = "" OrElse pFC.FindField(sName) >= 0 Then Return
    Try
      Dim pField As IFieldEdit = CType(ETGW_CoreClass.NewField(sName, fieldType), IFieldEdit)
      If fieldType = esriFieldType.esriFieldTypeString Then
        pField.Length_2 = iPrecision
      Else
        pField.Precision_2 = iPrecision
        pField.Scale_2 = iScale
      End If
      If sAlias <> "" Then pField.AliasName_2 = sAlias
      pFC.AddField(CType(pField, IField))
    Catch
    End Try
  End Sub

  ''' <summary>The full path of the output feature class named sOutName.</summary>
  Public Function GetOutputPath(ByVal sOutName As String) As String
    Return IO.Path.GetFullPath(sOutName)
  End Function

  ''' <summary>
  ''' Builds a temporary class in the system temp folder (a new name each call) with the shapes of
  ''' pSourceFC in pSR and an integer field sIdField numbering them from 1, and fills whichever
  ''' dictionary is given with number to shape or number to source feature. Nothing after a
  ''' message on failure.
  ''' </summary>
  Public Function ET_CreateSimpleFeatureClass(ByVal pSourceFC As IFeatureClass, ByVal sOutName As String, ByVal sGeometryKeyword As String, _
                                              ByVal pSR As ISpatialReference, ByVal sIdField As String, ByVal pFields As IFields, _
                                              ByVal dctGeometries As Dictionary(Of Integer, IGeometry), _
                                              ByVal dctFeatures As Dictionary(Of Integer, IFeature), _
                                              ByVal sTitle As String, ByVal sDescription As String, _
                                              ByVal bZ As Boolean, ByVal bM As Boolean) As IFeatureClass
    Dim pProg As ESRI.ArcGIS.Framework.IProgressDialog2 = Nothing
    Dim pStepPro As ESRI.ArcGIS.esriSystem.IStepProgressor = Nothing
    Dim pTrkCancel As ESRI.ArcGIS.esriSystem.ITrackCancel = Nothing
    Try
      Dim sError As String = ""
      Dim sTemp As String = IO.Path.Combine(IO.Path.GetTempPath(), "tmp" & Guid.NewGuid().ToString("N").Substring(0, 7))
      Dim pIdFields As New List(Of IField) From {ETGW_CoreClass.NewField(sIdField, esriFieldType.esriFieldTypeInteger)}
      Dim pOutFC As IFeatureClass = ETGW_CoreClass.CreateOutput(sTemp, pSourceFC.ShapeType, bZ, bM, pSR, pIdFields, sError)
      If pOutFC Is Nothing Then
        InputDialogs.ShowMessage(sError, sTitle, False)
        Return Nothing
      End If
      Dim lCount As Integer = pSourceFC.FeatureCount(Nothing)
      Dim lStep As Integer = GeoHelpers.ET_GetStep(lCount)
      PolygonTools.ET_InitializeProgDialog(pProg, pStepPro, pTrkCancel, lCount, lStep, sTitle, sDescription, True)
      Dim iId As Integer = pOutFC.FindField(sIdField)
      Dim pInsert As IFeatureCursor = pOutFC.Insert(True)
      Dim pCursor As IFeatureCursor = pSourceFC.Search(Nothing, False)
      Dim pFeature As IFeature = pCursor.NextFeature
      Dim lNumber As Integer = 0
      Do Until pFeature Is Nothing
        lNumber += 1
        If lNumber Mod lStep = 0 Then pStepPro.Step()
        Dim pShape As IGeometry = pFeature.ShapeCopy
        If pShape IsNot Nothing AndAlso pSR IsNot Nothing Then pShape.Project(pSR)
        Dim pBuffer As IFeatureBuffer = pOutFC.CreateFeatureBuffer()
        pBuffer.Shape = pShape
        pBuffer.Value(iId) = lNumber
        pInsert.InsertFeature(pBuffer)
        If dctGeometries IsNot Nothing Then dctGeometries.Add(lNumber, pShape)
        If dctFeatures IsNot Nothing Then dctFeatures.Add(lNumber, pFeature)
        pFeature = pCursor.NextFeature
      Loop
      pInsert.Flush()
      Return pOutFC
    Catch ex As Exception
      InputDialogs.ShowMessage(ex.Message & sCR, sTitle, False)
      Return Nothing
    Finally
      PolygonTools.ET_FinalizeProgDialog(pProg, pStepPro, pTrkCancel)
    End Try
  End Function

  ''' <summary>The workspace of the output: its folder (the stand-in has no enterprise geodatabase).</summary>
  Public Function GetEnterpriseGDBPath(ByVal sOutName As String) As String
    Return IO.Path.GetDirectoryName(GetOutputPath(sOutName))
  End Function

  ''' <summary>A new name in the workspace for an intermediate result of sOutName, never sOutName itself.</summary>
  Public Function GetQualifiedName(ByVal sWorkspacePath As String, ByVal sOutName As String) As String
    Dim sBase As String = Left(IO.Path.GetFileNameWithoutExtension(sOutName), 8)
    Return IO.Path.Combine(sWorkspacePath, sBase & "_" & Guid.NewGuid().ToString("N").Substring(0, 6))
  End Function

  ''' <summary>Deletes the feature class from disk; Nothing and failures are ignored.</summary>
  Public Sub ENT_DeleteFeatureclass(ByVal pFC As IFeatureClass)
    If pFC Is Nothing Then Return
    Try
      CType(pFC, IDataset).Delete()
    Catch
    End Try
  End Sub

  ''' <summary>Lets go of an intermediate feature class that is no longer needed: it is deleted.</summary>
  Public Sub ReleaseFeatureClass(ByVal pFC As IFeatureClass)
    ENT_DeleteFeatureclass(pFC)
  End Sub

  ''' <summary>
  ''' Target names for the fields, keyed by source field index: characters other than letters,
  ''' digits and underscores become underscores, a leading digit gets an F, a shapefile target cuts
  ''' to 10 characters, and repeats get a number. bAdjustName is True when any name changed.
  ''' </summary>
  Public Function fieldRen(ByVal sOutFName As String, ByVal pFields As IFields, ByRef bAdjustName As Boolean) As Dictionary(Of Integer, String)
    Dim dicNames As New Dictionary(Of Integer, String)
    Dim pUsed As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
    Dim bShape As Boolean = (ET_GetWSType(sOutFName) = sTYP_SHAPE)
    bAdjustName = False
    For i = 0 To pFields.FieldCount - 1
      Dim sName As String = pFields.Field(i).Name
      Dim sTarget As String = System.Text.RegularExpressions.Regex.Replace(sName, "[^A-Za-z0-9_]", "_")
      If sTarget = "" OrElse Char.IsDigit(sTarget(0)) Then sTarget = "F" & sTarget
      If bShape Then sTarget = Left(sTarget, 10)
      Dim n As Integer = 1
      Dim sUnique As String = sTarget
      While pUsed.Contains(sUnique)
        sUnique = Left(sTarget, If(bShape, 8, sTarget.Length)) & "_" & CStr(n)
        n += 1
      End While
      pUsed.Add(sUnique)
      dicNames.Add(i, sUnique)
      If sUnique <> sName Then bAdjustName = True
    Next
    Return dicNames
  End Function

End Module
End Namespace
