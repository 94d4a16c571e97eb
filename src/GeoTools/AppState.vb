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

End Module
End Namespace
