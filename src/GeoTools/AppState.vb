Imports ESRI.ArcGIS.ArcMapUI
Imports AlviLor

Namespace GeoTools
''' <summary>
''' Shared add-in state. MxApplication must be set before ET_GetTinLayer runs. CommandForm is
''' created when the module is first used.
''' </summary>
Module AppState

    Public MxApplication As IMxApplication
    Public CommandForm As frmETGWCommand = New frmETGWCommand()
    Public IsActive As Boolean = False

    Friend Structure ClassInfo
        Public className As String
        Public baseName As String
        Public fullName As String
        Public locationPath As String
        Public locationCategory As String
        Public locationWritable As Boolean
        Public classExists As Boolean
        Public classReplace As Boolean
        Public classValid As Boolean
    End Structure

    Friend Structure WorkspaceInfo
        Public wsName As String
        Public wsCategory As String
        Public wsValid As Boolean
    End Structure

    ''' <summary>Cancel tracker of the running preprocessing; InitProgress gives a fresh one.</summary>
    Public ProgressCancel As ESRI.ArcGIS.esriSystem.ITrackCancel

    ''' <summary>Starts the progress of a new preprocessing run with a fresh cancel tracker.</summary>
    Public Sub InitProgress()
        ProgressCancel = New ESRI.ArcGIS.esriSystem.CancelTracker
    End Sub

    ''' <summary>Clears the feature selection of the focus map, so no selected layer narrows a run.</summary>
    Public Sub ClearLayerSelection()
        If MxApplication Is Nothing Then Return
        Dim pDocument As IMxDocument = CType(CType(MxApplication, ESRI.ArcGIS.Framework.IApplication).Document, IMxDocument)
        pDocument.FocusMap.ClearSelection()
    End Sub

    ''' <summary>
    ''' Asks for the output feature class (a shapefile in a folder) in a save dialog titled sTitle,
    ''' owned by owner, and fills info. Choosing an existing shapefile (the dialog asks first)
    ''' sets classExists and classReplace. False when cancelled.
    ''' </summary>
    Public Function FileDlg(ByVal sTitle As String, ByRef info As ClassInfo, ByVal owner As Form) As Boolean
        Using dialog As New SaveFileDialog()
            dialog.Title = sTitle
            dialog.Filter = "Shapefile (*.shp)|*.shp"
            dialog.OverwritePrompt = True
            If dialog.ShowDialog(owner) <> DialogResult.OK Then Return False
            info.fullName = dialog.FileName
            info.baseName = IO.Path.GetFileNameWithoutExtension(dialog.FileName)
            info.className = info.baseName
            info.locationPath = IO.Path.GetDirectoryName(dialog.FileName)
            info.locationCategory = "Folder"
            info.locationWritable = (New IO.DirectoryInfo(info.locationPath).Attributes And IO.FileAttributes.ReadOnly) = 0
            info.classExists = IO.File.Exists(dialog.FileName)
            info.classReplace = info.classExists
            info.classValid = info.baseName <> "" AndAlso info.locationWritable
            Return True
        End Using
    End Function

    ''' <summary>
    ''' Deletes the existing output sBaseName in the folder sLocationPath, which the user chose to
    ''' replace. True when the output can now be written, False when the folder cannot be opened
    ''' or the output is still there. sCategory is always a folder of shapefiles here.
    ''' </summary>
    Public Function FindConflict(ByVal sLocationPath As String, ByVal sBaseName As String, ByVal sCategory As String) As Boolean
        Try
            Dim pWorkspace As ESRI.ArcGIS.Geodatabase.IWorkspace = New ESRI.ArcGIS.DataSourcesFile.ShapefileWorkspaceFactory().OpenFromFile(sLocationPath, 0)
            Dim pNames As ESRI.ArcGIS.Geodatabase.IWorkspace2 = CType(pWorkspace, ESRI.ArcGIS.Geodatabase.IWorkspace2)
            Dim featureClassType = ESRI.ArcGIS.Geodatabase.esriDatasetType.esriDTFeatureClass
            If pNames.NameExists(featureClassType, sBaseName) Then
                Dim pClass = CType(pWorkspace, ESRI.ArcGIS.Geodatabase.IFeatureWorkspace).OpenFeatureClass(sBaseName)
                CType(pClass, ESRI.ArcGIS.Geodatabase.IDataset).Delete()
            End If
            Return Not pNames.NameExists(featureClassType, sBaseName)
        Catch ex As Exception
            Return False
        End Try
    End Function

End Module
End Namespace
