' Stand-in for ESRI ArcObjects (ESRI.ArcGIS.ArcMap): the application object that the host hands to the add-in, not ArcObjects itself.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing

Namespace ESRI.ArcGIS.ArcMap

    ''' <summary>The ArcMap application: a new document and the editor extension.</summary>
    Partial Public Class Application
        Implements IApplication, IMxApplication

        Private ReadOnly m_document As IDocument = New MxDocument()
        Private ReadOnly m_editor As IExtension = New Global.ESRI.ArcGIS.Editor.Editor()

        Public ReadOnly Property Document As IDocument Implements IApplication.Document
            Get
                Return m_document
            End Get
        End Property

        ''' <summary>The handle of the host's window when the host shows one, else 0.</summary>
        Public Property hWnd As Integer Implements IApplication.hWnd

        Public Property Caption As String = "Untitled - ArcMap" Implements IApplication.Caption

        ''' <summary>The extension of that name (the editor is "ESRI Object Editor"), else Nothing.</summary>
        Public Function FindExtensionByName(extensionName As String) As IExtension Implements IApplication.FindExtensionByName
            If extensionName = m_editor.Name Then Return m_editor
            Return Nothing
        End Function

    End Class

    Public Class ApplicationClass
        Inherits Application
    End Class

End Namespace
