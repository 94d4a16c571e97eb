' Provides an ArcMap command that opens the purchase page in a web browser. OnCreate enables it
' only for an ArcMap hook. OnClick starts the browser path returned by GeoHelpers.GetBrowser,
' passing the shop address as its argument. The shared register functions add the class to the
' ArcMap command category during COM registration.
Imports System
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic
Imports System.Windows.Forms

Imports ESRI.ArcGIS.ADF.CATIDs

Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports System.Runtime.InteropServices.Marshal
Imports GeoTools

Namespace AlviLor
<ComClass(ETGWPurchase.ClassId, ETGWPurchase.InterfaceId, ETGWPurchase.EventsId)> _
<ProgId("VelriVan.ETGWPurchase")> _
Public NotInheritable Class ETGWPurchase : Inherits BaseCommand

#Region "COM GUIDs"
  Public Const ClassId As String = "a2005cb9-f452-472b-9e15-36b052c0fa9c"
  Public Const InterfaceId As String = "e2846bf3-36e0-4b98-a1ea-6f9c9573eadd"
  Public Const EventsId As String = "d0270315-3620-46b4-9de7-c0165c3b10f6"
#End Region

  'A reference to the application object
  Dim m_applicationhook As IApplication


  Public Sub New()
    m_category = "ET_GeoWizards" 'localizable text
    m_caption = "Purchase ET GeoWizards" 'localizable text
    m_message = "Purchase ET GeoWizards" 'localizable text 

    m_toolTip = "Purchase ET GeoWizards" 'localizable text 
    m_name = "ETGW_Purchase" 'unique id, non-localizable (e.g. "MyCategory_MyCommand")
  End Sub

  'ArcMap must register the custom command with its categories.
  <ComVisible(False)> _
  <ComRegisterFunction()> _
  Public Shared Sub RegisterFunction(ByVal registerType As System.Type)
    ArcGISCategoryRegistration(registerType)
  End Sub
  <ComVisible(False)> _
  <ComUnregisterFunction()> _
  Public Shared Sub UnregisterFunction(ByVal registerType As System.Type)
    ArcGISCategoryUnregistration(registerType)
  End Sub

  Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As System.Type)
    Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
    MxCommands.Register(regKey)
  End Sub
  Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As System.Type)
    Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
    MxCommands.Unregister(regKey)
  End Sub

  Public Overrides Sub OnCreate(ByVal hook As Object)
    ' With no hook, the method returns early and leaves m_enabled at the base-class value.
    If hook Is Nothing Then Exit Sub
    m_applicationhook = CType(hook, IApplication)

    'Disable if it is not ArcMap
    If TypeOf hook Is ESRI.ArcGIS.ArcMapUI.IMxApplication Then
      m_enabled = True
    Else
      m_enabled = False
    End If
  End Sub

  Public Overrides Sub OnClick()
    Dim oProcess As New Process()
    ' The browser executable is started directly instead of opening the address through the shell.
    ' An empty or invalid path therefore makes Process.Start throw, and nothing in this method
    ' catches it.
    oProcess.StartInfo.FileName = GeoHelpers.GetBrowser()
    oProcess.StartInfo.Arguments = "http://www.contoso.example/shop"
    Dim bStarted As Boolean = oProcess.Start()

  End Sub

End Class
End Namespace
