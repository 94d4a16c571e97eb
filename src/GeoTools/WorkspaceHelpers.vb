' Prepares field sets and workspace information for writing output data. Both field converters
' copy the input field collection into a new one with renamed clones and record each source name
' against its output name in the caller's fieldDic, so later value copying can look up target
' names. They take the per-index names from fieldRen when its flag asks for renaming, then replace
' non-breaking spaces with underscores. The dBASE variant also drops raster, blob, GUID and
' GlobalID fields, limits names to ten characters and resolves clashes with numbered suffixes. The
' other helpers return a feature class's workspace path and classify a workspace by the ending of
' its path.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase

Namespace GeoTools
Partial Module WorkspaceHelpers
  Public Function ET_WSNameAsString(ByVal pFC As IFeatureClass) As System.String
    Try
      Dim pDs As IDataset
      pDs = pFC
      Dim pWS As IWorkspace
      pWS = pDs.Workspace
      ' Returns the workspace PathName, or an empty string when pFC is not a dataset or any call
      ' fails.
      Return pWS.PathName

    Catch
      Return ""
    End Try

  End Function

  Public Function ET_ConvertToPGDBFields(ByVal pFields As ESRI.ArcGIS.Geodatabase.IFields, _
  ByRef fieldDic As System.Collections.Generic.Dictionary(Of System.String, System.String), _
  ByVal sOutFName As String) As IFields
    ' fix output field names within field dictionary
    ' returns pFields with right field names
    Dim bAdjustName As Boolean = False
    Try
      ' The names from fieldRen's index-to-name dictionary are applied only when bAdjustName is
      ' True after the call; otherwise every field keeps its source name.
      Dim dicF As Dictionary(Of Integer, String) = fieldRen(sOutFName, pFields, bAdjustName)

      Dim pFieldsClone As IFields = New Fields
      Dim pFCloneEdit As IFieldsEdit = pFieldsClone
      ' The output keeps the input's field count and order, and each slot is filled below by the
      ' same index.
      pFCloneEdit.FieldCount = pFields.FieldCount

      Dim fi As Integer
      Dim pField As IField
      Dim sFieldName As System.String
      Dim sFieldNameTarget As System.String
      Dim pFEdit As IFieldEdit
      Dim pFieldNew As IField
      Dim pClone As IClone
      Dim aFieldsInTarget As New List(Of String)
      For fi = 0 To pFields.FieldCount - 1
        pField = pFields.Field(fi)
        sFieldName = pField.Name

        If bAdjustName = True Then
          If dicF.ContainsKey(fi) Then
            sFieldNameTarget = dicF(fi)
          Else
            sFieldNameTarget = sFieldName
          End If
        Else
          sFieldNameTarget = sFieldName
        End If

        ' filter GPS field names
        If InStr(sFieldNameTarget, Chr(160)) <> 0 Then
          ' Chr(160) is the non-breaking space; a name written with one between "GPS" and "Time"
          ' becomes "GPS_Time".
          sFieldNameTarget = Replace(sFieldNameTarget, Chr(160), "_", 1, -1)
        End If
        If Not aFieldsInTarget.Contains(sFieldNameTarget) Then aFieldsInTarget.Add(sFieldNameTarget)

        ' Only the first mapping for a source name is recorded, and entries already in the
        ' caller's fieldDic are left as they are.
        If Not fieldDic.ContainsKey(sFieldName) Then
          fieldDic.Add(sFieldName, sFieldNameTarget)
        End If

        pClone = pField
        pFieldNew = pClone.Clone
        pFEdit = pFieldNew
        ' Renaming happens on a clone, so the caller's pFields keeps its original names.
        pFEdit.Name = sFieldNameTarget
        pFCloneEdit.Field(fi) = pFieldNew

      Next
      Dim pUID As UID = New UIDClass
      pUID.Generate()


      Return pFieldsClone

    Catch ex As Exception
      ' On any error the caller gets Nothing after the message and must check for it.
      InputDialogs.ShowMessage(Err.Description & sCR, "CreateTargetFCFields", False)
      Return Nothing
    End Try
  End Function


  Public Function ET_ConvertToDbfFields(ByVal pFields As IFields, _
  ByRef fieldDic As Dictionary(Of System.String, System.String), _
  ByVal sOutFName As System.String) As IFields
    ' reduces field count of output dbf
    ' fixes field name dictionary
    ' sOutFName = complete path of the output field
    ' returns pFields with right field names

    ' check for field renaming
    Dim bAdjustNames As Boolean = False
    Try
      Dim dicF As Dictionary(Of Integer, String) = fieldRen(sOutFName, pFields, bAdjustNames)

      ' Reduce length of fields in shape file if necessary
      Dim pFieldsClone As IFields = New Fields
      Dim pFCloneEdit As IFieldsEdit = pFieldsClone
      Dim pFieldNew As IField
      Dim sShortFieldNameTarget As System.String
      ' get fields of target FC and create fields for the target FC
      ' first count the fields which are kept
      Dim lFieldCount As Integer = 0
      Dim fi As Integer
      Dim pField As IField

      ' This first pass only sizes the output: FieldCount has to be set before the second pass
      ' fills slots 0 to lFieldCount-1.
      For fi = 0 To pFields.FieldCount - 1
        pField = pFields.Field(fi)
        ' skip raster, blob, GUID and GlobalID fields
        If pField.Type <> esriFieldType.esriFieldTypeRaster And _
        pField.Type <> esriFieldType.esriFieldTypeBlob And _
        pField.Type <> esriFieldType.esriFieldTypeGUID And _
        pField.Type <> esriFieldType.esriFieldTypeGlobalID Then
          lFieldCount += 1
        End If
      Next
      pFCloneEdit.FieldCount = lFieldCount
      ' now we loop through all source fields and decide if we want to keep them as they are or rename them!
      Dim aFieldNames As New List(Of System.String)
      Dim lCount As Integer = 0
      Dim sFieldName As System.String
      Dim sFieldNameTarget As System.String
      For fi = 0 To pFields.FieldCount - 1
        pField = pFields.Field(fi)
        ' skip raster, blob, GUID and GlobalID fields
        If pField.Type <> esriFieldType.esriFieldTypeRaster And _
        pField.Type <> esriFieldType.esriFieldTypeBlob And _
        pField.Type <> esriFieldType.esriFieldTypeGUID And _
        pField.Type <> esriFieldType.esriFieldTypeGlobalID Then

          sFieldName = pField.Name


          If bAdjustNames = True Then
            If dicF.ContainsKey(fi) Then
              sFieldNameTarget = dicF(fi)
            Else
              sFieldNameTarget = sFieldName
            End If
          Else
            sFieldNameTarget = sFieldName
          End If

          ' correct field names
          If Len(sFieldNameTarget) > 10 Then
            ' Longer names are cut to the ten-character dBASE limit; a clash switches to an
            ' 8-character stem plus a counter, e.g. SURFACE_AREA_A and SURFACE_AREA_B both cut to
            ' SURFACE_AR, so the second becomes SURFACE_1.
            sShortFieldNameTarget = Left(sFieldNameTarget, 10)
            If InStr(sShortFieldNameTarget, Chr(160)) <> 0 Then
              sShortFieldNameTarget = Replace(sShortFieldNameTarget, Chr(160), "_", 1, -1)
            End If
            If aFieldNames.Contains(sShortFieldNameTarget) Then
              Dim idx As Integer = 1
              Do
                sShortFieldNameTarget = Replace(Left(sFieldNameTarget, 8), Chr(160), "_") & CStr(idx)
                idx += 1
                ' Only suffixes 1 to 98 are tried; after that the loop stops with the stem plus 98
                ' whether or not it still clashes.
                If idx > 98 Then
                  Exit Do
                End If
              Loop While aFieldNames.Contains(sShortFieldNameTarget)

            End If
          Else
            sShortFieldNameTarget = sFieldNameTarget
            If InStr(sShortFieldNameTarget, Chr(160)) <> 0 Then
              sShortFieldNameTarget = Replace(sShortFieldNameTarget, Chr(160), "_", 1, -1)
            End If
            ' Short names follow the same clash rule, so a second NAME becomes NAME1; the
            ' comparison is case-sensitive.
            If aFieldNames.Contains(sShortFieldNameTarget) Then
              Dim idx As Integer = 1
              Do
                sShortFieldNameTarget = Replace(Left(sFieldNameTarget, 8), Chr(160), "_") & CStr(idx)
                idx += 1
                If idx > 98 Then
                  Exit Do
                End If
              Loop While aFieldNames.Contains(sShortFieldNameTarget)
            End If
          End If
          aFieldNames.Add(sShortFieldNameTarget)
          ' Add throws when the source name is already present, which ends in the Catch and
          ' returns Nothing, so fieldDic must not already hold these names.
          fieldDic.Add(sFieldName, sShortFieldNameTarget)
          ' clone the fields and write them to the output
          Dim pClone As IClone = pField
          pFieldNew = pClone.Clone
          Dim pFEdit As IFieldEdit = pFieldNew

          pFEdit.Name = sShortFieldNameTarget

          ' lCount packs the kept fields together, so output indices drift from source indices
          ' once a field is skipped.
          pFCloneEdit.Field(lCount) = pFieldNew
          lCount += 1
        End If
      Next

      Dim pUID As UID = New UIDClass
      pUID.Generate()


      Return pFieldsClone

    Catch ex As Exception
      InputDialogs.ShowMessage(Err.Description & sCR, "CreateTargetFCFields", False)
      Return Nothing
    End Try
  End Function

  Public Function ET_GetWSType(ByVal sPath As String) As String
    Try
      ' A trailing separator is reported to the user and then treated as a personal geodatabase.
      If Right(sPath, 1) = sPATH_SEP_STR Then
        InputDialogs.ShowMessage("Your path ends with a backslash.", "ET_GetWSType", False)
        Return sTYP_PERSONAL
      End If
      ' Only the last four characters are compared, ignoring case; any other path, including a
      ' plain folder, counts as shapefile, as does any error.
      If UCase(Right(sPath, 4)) = ".MDB" Then
        Return sTYP_PERSONAL
      End If
      If UCase(Right(sPath, 4)) = ".GDB" Then
        Return sTYP_FILE
      End If
      If UCase(Right(sPath, 4)) = ".SDE" Then
        Return sTYP_SDE
      End If
      Return sTYP_SHAPE
    Catch ex As Exception
      InputDialogs.ShowMessage("Error in ET_GetWSType: " & Err.Description & sCR, "ET_GetWSType", False)
      Return sTYP_SHAPE
    End Try
  End Function
End Module
End Namespace
