' Stand-in for ESRI ArcObjects (ESRI.ArcGIS.ADF.CATIDs): the types and members that the add-in calls, not ArcObjects itself.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports Microsoft.Win32

Namespace ESRI.ArcGIS.ADF.CATIDs

    Public NotInheritable Class MxCommands
      Private Const CategoryId As String = "{B56A7C42-83D4-11D2-A2E9-080009B6F22B}"
      ''' <summary>Records the class key (e.g. "HKEY_CLASSES_ROOT\CLSID\{guid}") in the ArcMap commands category.</summary>
      Public Shared Sub Register(regKey As String)
        CategoryRegistry.Register(regKey, CategoryId)
      End Sub
      Public Shared Sub Unregister(regKey As String)
        CategoryRegistry.Unregister(regKey, CategoryId)
      End Sub
    End Class

    Public NotInheritable Class MxCommandBars
      Private Const CategoryId As String = "{B56A7C4A-83D4-11D2-A2E9-080009B6F22B}"
      ''' <summary>Records the class key in the ArcMap command bars category.</summary>
      Public Shared Sub Register(regKey As String)
        CategoryRegistry.Register(regKey, CategoryId)
      End Sub
      Public Shared Sub Unregister(regKey As String)
        CategoryRegistry.Unregister(regKey, CategoryId)
      End Sub
    End Class

    ''' <summary>Writes and deletes "regKey\Implemented Categories\{category}" in the registry.</summary>
    Friend Module CategoryRegistry
      Public Sub Register(regKey As String, categoryId As String)
        Registry.SetValue(regKey & "\Implemented Categories\" & categoryId, "", "")
      End Sub

      ''' <summary>Deletes the category key of the class; a missing key is no error.</summary>
      Public Sub Unregister(regKey As String, categoryId As String)
        Dim hiveName = regKey.Split("\"c)(0)
        Dim hive As RegistryKey
        Select Case hiveName.ToUpperInvariant()
          Case "HKEY_CLASSES_ROOT" : hive = Registry.ClassesRoot
          Case "HKEY_CURRENT_USER" : hive = Registry.CurrentUser
          Case "HKEY_LOCAL_MACHINE" : hive = Registry.LocalMachine
          Case Else : Throw New ArgumentException("Unknown registry hive: " & hiveName, NameOf(regKey))
        End Select
        hive.DeleteSubKey(regKey.Substring(hiveName.Length).TrimStart("\"c) & "\Implemented Categories\" & categoryId, False)
      End Sub
    End Module

End Namespace
