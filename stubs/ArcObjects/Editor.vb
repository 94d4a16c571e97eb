' Stand-in for ESRI ArcObjects (ESRI.ArcGIS.Editor): the types and members that the add-in calls, not ArcObjects itself.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing

Namespace ESRI.ArcGIS.Editor

    Public Enum esriEditState
        esriStateNotEditing = 0
        esriStateEditing = 1
        esriStateEditingUnfocused = 2
    End Enum

    Public Interface IEditor
        ReadOnly Property EditState As esriEditState
        Sub StartEditing(workspace As IWorkspace)
        Sub StopEditing(saveChanges As Boolean)
    End Interface

    ''' <summary>The editor extension: it records whether an edit session is open.</summary>
    Partial Public Class Editor
        Implements IEditor, IExtension

        Private m_editState As esriEditState = esriEditState.esriStateNotEditing

        Public ReadOnly Property Name As String Implements IExtension.Name
            Get
                Return "ESRI Object Editor"
            End Get
        End Property

        Public ReadOnly Property EditState As esriEditState Implements IEditor.EditState
            Get
                Return m_editState
            End Get
        End Property

        Public Sub StartEditing(workspace As IWorkspace) Implements IEditor.StartEditing
            m_editState = esriEditState.esriStateEditing
        End Sub

        ''' <summary>
        ''' Ignores saveChanges and only resets the state; unlike ArcMap's editor, passing False
        ''' discards nothing here, because each change is already written to the shapefile.
        ''' </summary>
        Public Sub StopEditing(saveChanges As Boolean) Implements IEditor.StopEditing
            m_editState = esriEditState.esriStateNotEditing
        End Sub

    End Class

    Public Class EditorClass
        Inherits Editor
    End Class

End Namespace
