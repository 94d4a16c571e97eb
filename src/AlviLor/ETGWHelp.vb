' Provides an ArcMap command that opens the HTML help at its index page. OnCreate enables the
' command only for an ArcMap hook and leaves it untouched when the hook is Nothing. OnClick hands
' the page name to HelpLauncher. The shared register functions add the class to the ArcMap command
' category during COM registration.
Imports System
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic
Imports System.Windows.Forms
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geometry
Imports GeoTools

Namespace AlviLor
<ComClass(ETGWHelp.ClassId, ETGWHelp.InterfaceId, ETGWHelp.EventsId)> _
<ProgId("VelriVan.ETGWHelp")> _
Public NotInheritable Class ETGWHelp : Inherits BaseCommand

#Region "COM GUIDs"
  Public Const ClassId As String = "fa57b444-4fd7-4892-93f8-6d9f08378016"
  Public Const InterfaceId As String = "293941d6-a862-491c-a972-7be410616733"
  Public Const EventsId As String = "34838641-3dde-4861-a12a-dc1f3bb435ec"
#End Region

  'A reference to the application object
  Dim m_applicationhook As IApplication


  Public Sub New()
    m_category = "ET_GeoWizards" 'localizable text 
    m_caption = "Help For ET GeoWizards."  'localizable text 
    m_message = "Help For ET GeoWizards."  'localizable text 
    m_toolTip = "Help For ET GeoWizards."  'localizable text 
    m_name = "ETGW_Help"   'unique id, non-localizable (e.g. "MyCategory_MyCommand")
  End Sub

  'ArcMap must register the custom command with its categories.
  <ComRegisterFunction()> _
  <ComVisible(False)> _
  Shared Sub RegisterFunction(ByVal registerType As Type)
    ArcGISCategoryRegistration(registerType)
  End Sub
  <ComUnregisterFunction()> _
  <ComVisible(False)> _
  Shared Sub UnregisterFunction(ByVal registerType As Type)
    ArcGISCategoryUnregistration(registerType)
  End Sub

  Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
    ' Doubled braces are literal in String.Format, so for the class GUID this gives
    ' HKEY_CLASSES_ROOT\CLSID\{guid}.
    Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
    MxCommands.Register(regKey)
  End Sub
  Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
    Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
    MxCommands.Unregister(regKey)
  End Sub

  Public Overrides Sub OnCreate(ByVal hook As Object)
    ' Returning early keeps m_applicationhook unset and leaves m_enabled at the base-class value.
    If hook Is Nothing Then Exit Sub
    m_applicationhook = CType(hook, IApplication)

    'Disable if it is not ArcMap
    If TypeOf hook Is ESRI.ArcGIS.ArcMapUI.IMxApplication Then
      ' Any host that is not an ArcMap application, such as ArcCatalog, gets a disabled command.
      m_enabled = True
    Else
      m_enabled = False
    End If
  End Sub

  Public Overrides Sub OnClick()

    ' The page name is relative, and how it is resolved is left to HelpLauncher.
    HelpLauncher.OpenHTMLHelp(0, "index.html")

  End Sub

End Class
End Namespace
