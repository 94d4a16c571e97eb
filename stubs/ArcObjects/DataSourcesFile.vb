' Stand-in for ESRI ArcObjects (ESRI.ArcGIS.DataSourcesFile): the shapefile workspace factory that the add-in calls, not ArcObjects itself.
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.DataSourcesFile

    ''' <summary>Opens a folder of shapefiles as a workspace.</summary>
    Public Class ShapefileWorkspaceFactory
        Implements IWorkspaceFactory

        ''' <summary>The workspace of an existing folder.</summary>
        Public Function OpenFromFile(fileName As String, hWnd As Integer) As IWorkspace Implements IWorkspaceFactory.OpenFromFile
            If Not IO.Directory.Exists(fileName) Then Throw New IO.DirectoryNotFoundException("Workspace not found: " & fileName)
            Return New ShapefileWorkspace(IO.Path.GetFullPath(fileName))
        End Function

    End Class

    Public Class ShapefileWorkspaceFactoryClass
        Inherits ShapefileWorkspaceFactory
    End Class

End Namespace
