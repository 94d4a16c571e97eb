Imports System.IO
Imports System.Text.RegularExpressions

Namespace GeoTools
Module PathHelper

    ''' <summary>
    ''' Reduces a catalog path inside a geodatabase (.gdb, .mdb or .sde) to the geodatabase's own
    ''' path, so that its workspace kind can be recognised. Any other path comes back unchanged.
    ''' </summary>
    Public Function GetGdbPath(ByVal sPath As String) As String
        Dim m As Match = Regex.Match(sPath, "^.*?\.(gdb|mdb|sde)(?=[\\/]|$)", RegexOptions.IgnoreCase)
        If m.Success Then Return m.Value
        Return sPath
    End Function

    ''' <summary>
    ''' Turns a path below ArcCatalog's "Database Connections" into the file-system path of the
    ''' user's connection files (application data\ESRI\Desktop&lt;version&gt;\ArcCatalog).
    ''' </summary>
    Public Function SetWorkspaceToPersonal(ByVal sPath As String) As String
        Dim sFolder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), _
                                             "ESRI", "Desktop" & Left(GeoHelpers.ESRIcode(), 4), "ArcCatalog")
        Return sPath.Replace("Database Connections", sFolder)
    End Function

End Module
End Namespace
